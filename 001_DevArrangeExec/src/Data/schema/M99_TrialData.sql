-- 試用版の見本の行（M90_Config.sql などの後に読む）: どの画面でも作れず、画面が読む行。名前は画面で直せる
-- （部署名・略称は 部署変更、端末の種類は 設定マスタ保守）

-- 部署: 階 1F（K05 "01"）の部署 0101～0103（yobi1 = 階）。ShortName1 は棚卸集計表の部署の行の名前
INSERT INTO M10_Depart (delflg, DepartLock, DepartCode, DepartName, ShortName1, Line, yobi1) VALUES
  ('0', '', '0101', '総務課', '総務', 1, '01'), ('0', '', '0102', '医事課', '医事', 2, '01'), ('0', '', '0103', '情報システム課', '情報', 3, '01');

-- 端末の種類（アイコン切替 1）: yobi1 "1" 主アイコン, yobi2 台数の上限, yobi3 種別, yobi4 アイコンの文字, yobi6 文字の大きさ,
-- yobi7/8 アイコンの高さ/幅, yobi12/13 背景色/文字色, yobi20 アイコンの画像（見本の無地の画像。yobi19 が "1" なら端末配置にも出る）,
-- yobi30 資産管理の明細の一覧
INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi2, yobi3, yobi4, yobi6, yobi7, yobi8, yobi12, yobi13, yobi19, yobi20, yobi30) VALUES
  ('DevIcon', 1, 'PC', 'パソコン', '1', '1', '99', 'PC', 'PC', '10', '32', '32', 'LightBlue', 'Black', '', 'Data\Icon\端末.png', 'List1'),
  ('DevIcon', 2, 'PR', 'プリンタ', '1', '1', '99', 'PR', 'PR', '10', '32', '32', 'LightPink', 'Black', '', 'Data\Icon\端末.png', 'List1');

-- コメントの定型文（K04）: linkdivision1 "1"～"3" はコメント分類ボタン（Hard/Soft/other）
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2, line) VALUES
  ('K04', '101', '電源を確認', '1', '', '', 1), ('K04', '102', '修理中', '1', '', '', 2),
  ('K04', '201', 'OSを更新', '2', '', '', 1), ('K04', '202', 'ソフトを追加', '2', '', '', 2),
  ('K04', '301', '移設予定', '3', '', '', 1), ('K04', '302', '廃棄予定', '3', '', '', 2);

-- 点検登録の点検区分（K09）
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2, line) VALUES
  ('K09', '01', '定期点検', '', '', '', 1), ('K09', '02', '臨時点検', '', '', '', 2), ('K09', '03', '故障対応', '', '', '', 3);

-- 端末ラベル（Data\Xsl\端末ラベル.xlsx）に書く位置: yobi45 行, yobi46 列（B列: 2 配置コード, 3 端末CD, 4 端末名, 5 資産番号）
UPDATE M90_Config SET yobi45 = '3', yobi46 = '2' WHERE configname = 'DevArrangeName' AND value = 'DeviceCode';
UPDATE M90_Config SET yobi45 = '4', yobi46 = '2' WHERE configname = 'DevArrangeName' AND value = 'DeviceName';
UPDATE M90_Config SET yobi45 = '5', yobi46 = '2' WHERE configname = 'DevArrangeName' AND value = 'Assetno';
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi45, yobi46) VALUES ('DevArrangeName', 4, 'ArrangeCode', '', '配置コード', '80', '2', '2');

-- ルーム: コードの2～3文字目が図面上の位置（F01 → 1）。RoomLeft～RoomLeftWid, RoomTop～RoomTopHig は端末配置の画面の座標で、
-- 図面（切出しの 800x600）は画面の (6, 76) から。yobi1/yobi2 は図面を動かす前の左・上（フロア図面に出す位置）
INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName, line, RoomLeft, RoomLeftWid, RoomWidth, RoomTop, RoomTopHig, RoomHeigth, yobi1, yobi2) VALUES
  ('0', '0101', 'F01', '会議室', 1, 56, 356, 300, 126, 326, 200, '56', '126'), ('0', '0101', 'F02', '書庫', 2, 406, 656, 250, 126, 326, 200, '406', '126'),
  ('0', '0102', 'F01', '受付', 1, 56, 356, 300, 126, 326, 200, '56', '126'), ('0', '0102', 'F02', '診察室', 2, 406, 656, 250, 126, 326, 200, '406', '126'),
  ('0', '0103', 'F01', 'サーバー室', 1, 56, 356, 300, 126, 326, 200, '56', '126'), ('0', '0103', 'F02', '事務室', 2, 406, 656, 250, 126, 326, 200, '406', '126');

-- 補充物品（S01）: namecode 資産名称コード, shortname2 単価, linkdivision1 区分。補充処理は一覧1（DevIcon yobi30 "List1"）の
-- 位置（yobi6）101 以上の FacilityAssetsName の行を補充の枠とし、value の端末の項目に補充を記録する（yobi8 分類）
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2, line) VALUES
  ('S01', 'S001', 'トナー', '消耗品', '', '1200', 1), ('S01', 'S002', '用紙 A4', '消耗品', '', '500', 2), ('S01', 'S003', 'マウス', '備品', '', '800', 3);
INSERT INTO M90_Config (configname, number, value, yobi1, yobi2, yobi6, yobi8) VALUES
  ('FacilityAssetsName', 9, 'yobi40', '補充1', '60', '101', '消耗品'), ('FacilityAssetsName', 10, 'yobi41', '補充2', '60', '102', '消耗品'),
  ('FacilityAssetsName', 11, 'yobi42', '補充3', '60', '103', '備品');
