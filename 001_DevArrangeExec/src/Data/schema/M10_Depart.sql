-- 部署マスタ
CREATE TABLE M10_Depart (
  delflg TEXT, DepartLock TEXT, DepartCode TEXT, DepartName TEXT, ShortName1 TEXT, ShortName2 TEXT, ShortName3 TEXT,
  Line INTEGER, DiagramAddress TEXT, Remarks TEXT,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT, yobi4 TEXT, yobi5 TEXT, yobi6 TEXT, yobi7 TEXT, yobi8 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);

-- 部署コード 0000 は配置コードの採番用（yobi2 に最後に採番した配置コード、yobi1 が空白なので部署一覧には出ない）
INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, yobi2) VALUES ('0', '0000', '配置コード採番', '', '00000000');
