-- ClassExcel と移設図面が読む設定（Data\Xsl のテンプレートの並びに合わせる）

-- アイコン凡例 (アイコン凡例.xlsx): yobi2 行の高さ, yobi3/4 字体と大きさ, yobi5/6 1列目/2列目のアイコンの列
-- (画像|名称|種別|yobi4|yobi5), yobi10/11 アイコンの高さ/幅, yobi12 画像の列, yobi13 1行のアイコン数
INSERT INTO M90_Config (configname, number, value, devicechange, yobi1, yobi2, yobi3, yobi4, yobi5, yobi6, yobi7, yobi8, yobi9,
  yobi10, yobi11, yobi12, yobi13)
VALUES ('UsageGuidePrint', 0, '', '', '40', '30', 'MS Gothic', '9', 'A|B|C|D|E', 'F|G|H|I|J', '', '', '',
  '20', '20', 'A|F', '2');

-- 移設図面 (移設図面.xlsx): yobi8 出力名, yobi9 テンプレート, yobi10/11 フロア図面の左上/右下, yobi12/13 レイアウト図の左上/右下,
-- yobi14 配置コード, yobi15-17 記入セル と yobi27-29 その項目（#floor, #depart, 端末配置の列名）
INSERT INTO M90_Config (configname, number, value, devicechange, yobi8, yobi9, yobi10, yobi11, yobi12, yobi13, yobi14,
  yobi15, yobi16, yobi17, yobi27, yobi28, yobi29)
VALUES ('RelocationList', 0, '', '', '移設図面', '移設図面.xlsx', 'A3', 'E20', 'F3', 'J20', 'B22',
  'B23', 'B24', 'B25', '#floor,#depart', 'DeviceCode,DeviceName', 'Assetno');
