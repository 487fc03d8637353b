-- 端末配置マスタ (配置状況マスタ)
CREATE TABLE M01_DevArrange (
  ArrangeCode TEXT, DepartCode TEXT, RoomCode TEXT, DeviceChange TEXT, DeviceCode TEXT,
  DeviceType TEXT, DeviceSubtype TEXT, DeviceName TEXT,
  IconTop INTEGER, IconTopHig INTEGER, IconLeft INTEGER, IconLeftWid INTEGER, SplitIconTop INTEGER, SplitIconLeft INTEGER,
  other TEXT, remarks TEXT, assetno TEXT, serialno INTEGER, MacAddress TEXT, mountingdate TEXT, supplement TEXT, delflg TEXT,
  yobi0 TEXT, yobi1 TEXT, yobi2 TEXT, yobi3 TEXT, yobi4 TEXT, yobi5 TEXT, yobi6 TEXT, yobi7 TEXT, yobi8 TEXT, yobi9 TEXT,
  yobi10 TEXT, yobi11 TEXT, yobi12 TEXT, yobi13 TEXT, yobi14 TEXT, yobi15 TEXT, yobi16 TEXT, yobi17 TEXT, yobi18 TEXT, yobi19 TEXT,
  yobi20 TEXT, yobi21 TEXT, yobi22 TEXT, yobi23 TEXT, yobi24 TEXT, yobi25 TEXT, yobi26 TEXT, yobi27 TEXT, yobi28 TEXT, yobi29 TEXT,
  yobi30 TEXT, yobi31 TEXT, yobi32 TEXT, yobi33 TEXT, yobi34 TEXT, yobi35 TEXT, yobi36 TEXT, yobi37 TEXT, yobi38 TEXT, yobi39 TEXT,
  yobi40 TEXT, yobi41 TEXT, yobi42 TEXT, yobi43 TEXT, yobi44 TEXT, yobi45 TEXT, yobi46 TEXT, yobi47 TEXT, yobi48 TEXT, yobi49 TEXT,
  yobi50 TEXT, yobi51 TEXT, yobi52 TEXT, yobi53 TEXT, yobi54 TEXT, yobi55 TEXT, yobi56 TEXT, yobi57 TEXT, yobi58 TEXT, yobi59 TEXT,
  yobi60 TEXT, yobi61 TEXT, yobi62 TEXT, yobi63 TEXT, yobi64 TEXT, yobi65 TEXT, yobi66 TEXT, yobi67 TEXT, yobi68 TEXT, yobi69 TEXT,
  yobi70 TEXT, yobi71 TEXT, yobi72 TEXT, yobi73 TEXT, yobi74 TEXT, yobi75 TEXT, yobi76 TEXT, yobi77 TEXT, yobi78 TEXT, yobi79 TEXT,
  yobi80 TEXT, yobi81 TEXT, yobi82 TEXT, yobi83 TEXT, yobi84 TEXT, yobi85 TEXT, yobi86 TEXT, yobi87 TEXT, yobi88 TEXT, yobi89 TEXT,
  yobi90 TEXT, yobi91 TEXT, yobi92 TEXT, yobi93 TEXT, yobi94 TEXT, yobi95 TEXT, yobi96 TEXT, yobi97 TEXT, yobi98 TEXT, yobi99 TEXT,
  adddate TEXT, addid TEXT, addterminal TEXT, updatedate TEXT, updateid TEXT, updateterminal TEXT
);
