-- 名称マスタ (設置場所管理マスタ)
CREATE TABLE M09_Name (
  namedivision TEXT, namecode TEXT, namename TEXT, linkdivision1 TEXT, shortname1 TEXT, shortname2 TEXT, line INTEGER,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);

-- 起動時に読む行: K05 "00" の linkdivision1 は建物数、K05 "01" 以降は階(linkdivision1 = 建物番号)、
-- K04 linkdivision1 "0" の yobi1-3 はコメント分類ボタンの表示名
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2, line, yobi1, yobi2, yobi3)
VALUES ('K05', '00', '建物', '1', '', '', 0, '', '', ''),
       ('K05', '01', '1F', '1', '1F', '', 1, '', '', ''),
       ('K04', '0', 'コメント分類', '0', '', '', 0, 'Hard ｺﾒﾝﾄ', 'Soft ｺﾒﾝﾄ', 'otherｺﾒﾝﾄ');
