-- ルームマスタ
CREATE TABLE M02_Room (
  delflg TEXT, DepartCode TEXT, RoomCode TEXT, RoomName TEXT, line INTEGER,
  RoomLeft INTEGER, RoomLeftWid INTEGER, RoomWidth INTEGER, RoomTop INTEGER, RoomTopHig INTEGER, RoomHeigth INTEGER, remarks TEXT,
  yobi1 TEXT, yobi2 TEXT, yobi3 TEXT, yobi4 TEXT, yobi5 TEXT, yobi6 TEXT, yobi7 TEXT, yobi8 TEXT, yobi9 TEXT, yobi10 TEXT,
  yobi11 TEXT, yobi12 TEXT, yobi13 TEXT, yobi14 TEXT, yobi15 TEXT, yobi16 TEXT, yobi17 TEXT, yobi18 TEXT, yobi19 TEXT, yobi20 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);
