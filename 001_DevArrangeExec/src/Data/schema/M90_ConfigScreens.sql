-- フロア図面と資産管理の画面が開くときに読む設定（M90_Config.sql の後に読む）

-- フロア図面: yobi1/2 資産のある・棚卸済みアイコンの枠の色/太さ, yobi3 設置場所を入れる yobi の番号, yobi4/5 設置場所の行/使用,
-- yobi7/8 出力画像の縁の色/太さ, yobi9 背景色の候補, yobi11 図形の線の太さ, yobi13 端末CDラベルの高さの割り
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi3, yobi4, yobi5, yobi7, yobi8, yobi9, yobi11, yobi13)
VALUES ('DevArrangeFloor', 0, '', '', 'Red', '2', '9', '0', '1', 'Black', '2', 'Lime|Cyan|LightGreen', '2', '1');

-- 資産管理の明細: 設定の値（value = 項目名、yobi1 = 値）
INSERT INTO M90_Config (configname, number, value, yobi1) VALUES
  ('FacilityAssetsList', 0, 'FontName', 'MS Gothic'), ('FacilityAssetsList', 1, 'FontSize', '9.75'), ('FacilityAssetsList', 2, '明細行数', '25');

-- 資産管理の明細の列: value = 端末配置マスタの項目, yobi1 見出し, yobi2 幅, yobi6 一覧1での位置, yobi7 配置(16 左)
INSERT INTO M90_Config (configname, number, value, yobi1, yobi2, yobi6, yobi7) VALUES
  ('FacilityAssetsName', 1, 'DepartCode', '部署', '60', '1', '16'), ('FacilityAssetsName', 2, 'DeviceCode', '端末CD', '60', '2', '16'),
  ('FacilityAssetsName', 3, 'DeviceName', '端末名称', '150', '3', '16'), ('FacilityAssetsName', 4, 'Assetno', '資産番号', '100', '4', '16'),
  ('FacilityAssetsName', 5, 'yobi9', '設置場所', '120', '5', '16'), ('FacilityAssetsName', 6, 'yobi15', '機器区分', '100', '6', '16'),
  ('FacilityAssetsName', 7, 'yobi17', '機器モデル', '120', '7', '16'), ('FacilityAssetsName', 8, 'yobi5', '棚卸', '40', '8', '32');

-- 資産管理の集計: 行0 は yobi9 固定列, yobi15-17 見出し・行・交互行の色。列は value 種別/端末種別名/台数,
-- yobi1 見出し, yobi2 幅, yobi3 使用, yobi6 位置, yobi7 配置(99 = 0 も表示)。横明細G/GCNT は明細の横並び（無し）
INSERT INTO M90_Config (configname, number, value, yobi9, yobi15, yobi16, yobi17) VALUES ('FacilityAssetsTotal', 0, '', '2', 'LightSteelBlue', 'White', 'WhiteSmoke');
INSERT INTO M90_Config (configname, number, value, yobi1, yobi2, yobi3, yobi6, yobi7) VALUES
  ('FacilityAssetsTotal', 1, '種別', '種別', '80', '1', '1', '16'), ('FacilityAssetsTotal', 2, '端末種別名', '端末種別名', '150', '1', '2', '16'),
  ('FacilityAssetsTotal', 3, '台数', '台数', '60', '1', '3', '99');
INSERT INTO M90_Config (configname, number, value, yobi1) VALUES ('FacilityAssetsTotal', 4, '横明細G', '1'), ('FacilityAssetsTotal', 5, '横明細GCNT', '0');

-- 資産管理の明細は端末の種類（DevIcon）ごとに一覧1の列で出す（yobi30 = 一覧の名前）
UPDATE M90_Config SET yobi30 = 'List1' WHERE configname = 'DevIcon' AND number > 0 AND IFNULL(yobi30, '') = '';
