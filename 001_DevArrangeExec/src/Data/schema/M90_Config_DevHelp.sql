-- HELP（K08）: linkdivision1 "1"～"4" はボタン（設計書・マニュアル・操作例・その他）のタブ、
-- "<ボタン><タブ>" はその明細（namename 操作, shortname1 内容, shortname2 Manual フォルダの <名前>.PDF）
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2, line) VALUES
  ('K08', '1', '画面', '1', '', '', 1), ('K08', '2', '操作', '2', '', '', 2),
  ('K08', '11', 'メニュー', '11', '端末配置・資産管理・棚卸管理・保守などの画面を開く', '', 11),
  ('K08', '21', '操作マニュアル', '21', '画面ごとの操作', '操作マニュアル', 21);
