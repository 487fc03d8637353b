-- 設定マスタ (デフォルト設定マスター)。line は行の鍵
CREATE TABLE M90_Config (
  line INTEGER PRIMARY KEY, configname TEXT, number INTEGER, value TEXT, remarks TEXT, devicechange TEXT,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT, yobi4 TEXT, yobi5 TEXT, yobi6 TEXT, yobi7 TEXT, yobi8 TEXT, yobi9 TEXT, yobi10 TEXT,
  yobi11 TEXT, yobi12 TEXT, yobi13 TEXT, yobi14 TEXT, yobi15 TEXT, yobi16 TEXT, yobi17 TEXT, yobi18 TEXT, yobi19 TEXT, yobi20 TEXT,
  yobi21 TEXT, yobi22 TEXT, yobi23 TEXT, yobi24 TEXT, yobi25 TEXT, yobi26 TEXT, yobi27 TEXT, yobi28 TEXT, yobi29 TEXT, yobi30 TEXT,
  yobi31 TEXT, yobi32 TEXT, yobi33 TEXT, yobi34 TEXT, yobi35 TEXT, yobi36 TEXT, yobi37 TEXT, yobi38 TEXT, yobi39 TEXT, yobi40 TEXT,
  yobi41 TEXT, yobi42 TEXT, yobi43 TEXT, yobi44 TEXT, yobi45 TEXT, yobi46 TEXT, yobi47 TEXT, yobi48 TEXT, yobi49 TEXT, yobi50 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);

-- 試用版のデータベース: 施設名は「架空の施設」。yobi4 使用期限と yobi6 は初回起動で、yobi5 処理日時は毎回の起動で入る
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi4, yobi5, yobi6)
VALUES ('DepartInfo', 0, '', '', '架空の施設', '', '', '');

-- 図面の既定: yobi1/2 作業領域の高さ/幅, yobi7/8 フォームの高さ/幅, yobi3/4 分割枠の高さ/幅, yobi5/6 備考欄の高さ/幅, yobi11*12 コメント文字数, yobi13 備考行数,
-- yobi14-16 ルーム名の文字/幅/高さ, yobi17-19 色, yobi20/21 枠, yobi22 端末表示, yobi23-25 資産番号の表示位置/桁/開始,
-- yobi28/30 枠の色, yobi31/32 ドット数/メートル, yobi33 線の太さ, yobi34-38 透過率, yobi39-42 部署名の字体と大きさ,
-- yobi43 部署名を囲む文字, yobi44/45 備考の字体と大きさ
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi7, yobi8, yobi3, yobi4, yobi5, yobi6, yobi11, yobi12, yobi13, yobi14, yobi15, yobi16,
  yobi17, yobi18, yobi19, yobi20, yobi21, yobi22, yobi23, yobi24, yobi25, yobi28, yobi30, yobi31, yobi32, yobi33,
  yobi34, yobi35, yobi36, yobi37, yobi38, yobi39, yobi40, yobi41, yobi42, yobi43, yobi44, yobi45)
VALUES ('Diagram', 0, '', '', '606', '802', '720', '1100', '600', '800', '300', '200', '10', '5', '10', '9', '80', '20',
  'LightYellow', 'Black', 'White', '10', '10', '端末CD', 'Right', '4', '1', 'Red', 'Blue', '100', '10', '2',
  '1.0', '1.0', '1.0', '1.0', '1.0', 'MS Gothic', '9', 'MS Gothic', '9', '()', 'MS Gothic', '9');

-- 端末アイコンの基本行: yobi4 ラベル位置, yobi8 配置替えの最大番号, yobi9 小ラベル表示, yobi15 背景色, yobi17 アイコンの形
INSERT INTO M90_Config (configname, number, value, devicechange, yobi4, yobi8, yobi9, yobi15, yobi17)
VALUES ('DevIcon', 0, '', '', '40', '3', 'DISP', 'White', 'Picture');

-- 画面の設定（開くときに読む）。行0 は画面の設定、行1～ は項目: number = 項目番号, yobi1 = 見出し,
-- yobi2 = 幅, yobi3 = 使用("1"), yobi4 = 入力("1"), yobi6 = 位置, yobi7 = 配置(16 左, 64 右)
-- 色の設定: yobi1 背景に出さない色, yobi2 文字色に出す色, yobi4/5 1行の色数, yobi9/10 フォームの高さ/幅
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi4, yobi5, yobi9, yobi10)
VALUES ('ColorDialog', 0, '', '', 'Transparent', 'Black|White|Red|Blue|Green|Yellow', '8', '6', '560', '640');
-- 棚卸集計表: 行0 yobi5/6 フォームの高さ/幅。項目 1 部署CD, 2 部署名, 3 合計（3列）, 4 端末種類ごと（"*"）
INSERT INTO M90_Config (configname, number, value, devicechange, yobi5, yobi6) VALUES ('DevStokTotal', 0, '', '', '480', '900');
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi3, yobi6, yobi7) VALUES
  ('DevStokTotal', 1, '', '', '部署CD', '60', '1', '1', '16'), ('DevStokTotal', 2, '', '', '部署名', '150', '1', '2', '16'),
  ('DevStokTotal', 3, '', '', '合計', '80', '1', '3', '64'), ('DevStokTotal', 4, '', '', '*', '80', '1', '4', '64');
-- ルーム名変更・部署名変更（RoomDialog）: 項目 3 コード, 4 名前（入力可）, 部署の 5 略称（入力可。棚卸集計表の部署の行に出る名前）
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi3, yobi4, yobi6) VALUES
  ('RoomMaintenance', 0, '', '', '', '', '', '', ''), ('RoomMaintenance', 3, '', '', 'ルームコード', '100', '1', '0', '1'),
  ('RoomMaintenance', 4, '', '', 'ルーム名', '200', '1', '1', '2'),
  ('departMaintenance', 0, '', '', '', '', '', '', ''), ('departMaintenance', 3, '', '', '部署コード', '100', '1', '0', '1'),
  ('departMaintenance', 4, '', '', '部署名', '200', '1', '1', '2'), ('departMaintenance', 5, '', '', '略称', '100', '1', '1', '3');
-- 詳細一覧項目登録: 行0 yobi2 行の高さ, yobi3/4 フォント, yobi5/6 フォームの高さ/幅。
-- 列: yobi1 列番号（4 以上は value の一覧だけ、yobi1 = "4" の value が一覧名）, yobi2 幅, yobi3 表示, yobi4 見出し,
-- yobi6 入力, yobi9 配置(16/32/64), yobi10 区分("3" 数値), yobi11 入力方式, yobi12 DevArrangeName の項目
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi3, yobi4, yobi5, yobi6, yobi9, yobi10, yobi11, yobi12) VALUES
  ('DetailListInput', 0, '', '', '', '20', 'MS Gothic', '9', '480', '900', '', '', '', ''),
  ('DetailListInput', 1, '', '', '1', '50', '1', 'No', '', '0', '64', '3', 'Num', 'number'),
  ('DetailListInput', 2, '', '', '2', '150', '1', '項目名', '', '1', '16', '', 'Col', 'Yobi1'),
  ('DetailListInput', 3, '', '', '3', '60', '1', '幅', '', '1', '64', '3', 'Wid', 'Yobi2'),
  ('DetailListInput', 4, '一覧1', '', '4', '130', '1', '一覧1の位置(999:なし)', '', '1', '64', '3', 'Col', 'Yobi10');
-- 端末一覧の項目（DevArrangeName）: value 端末配置マスタの項目, yobi1 見出し, yobi2 幅, yobi10 一覧1の位置, yobi6 フィルター条件入力の欄の位置
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi10, yobi6) VALUES
  ('DevArrangeName', 1, 'DeviceCode', '', '端末CD', '60', '1', '1'), ('DevArrangeName', 2, 'DeviceName', '', '端末名称', '150', '2', '2'),
  ('DevArrangeName', 3, 'Assetno', '', '資産番号', '100', '3', '3');
