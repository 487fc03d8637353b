-- 名称マスタ (設置場所管理マスタ)
CREATE TABLE M09_Name (
  namedivision TEXT, namecode TEXT, namename TEXT, linkdivision1 TEXT, shortname1 TEXT, shortname2 TEXT, line INTEGER,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);
