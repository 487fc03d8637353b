-- 名称マスタ (設置場所管理マスタ)
CREATE TABLE M09_Name (
  namedivision TEXT, namecode TEXT, namename TEXT, linkdivision1 TEXT, shortname1 TEXT, shortname2 TEXT, line INTEGER,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);

-- 階（K05）: 起動時に読む。namecode '00' の linkdivision1 は棟の数、各階の linkdivision1 は棟の番号
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, line) VALUES ('K05', '00', '全館', '1', '全館', 0);
INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, line) VALUES ('K05', '01', '1F', '1', '1F', 1);
