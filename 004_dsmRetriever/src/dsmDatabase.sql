-- Schema of dsmDatabase.dsm, the server's database (columns as ServerData.vb's structures and
-- dsmRetriever.vb's INSERTs give them). The setup step creates the file from it.
CREATE TABLE AccessInfo (
    YMD TEXT, HMS TEXT, YMDHMS DATETIME, QQ INTEGER, L TEXT, XXXX TEXT, N9999 TEXT, FF TEXT,
    A TEXT, S88888888 TEXT, BB TEXT, UU TEXT, MM TEXT,
    IR1 INTEGER, IR2 INTEGER, BR BOOLEAN, DR DATETIME, SR1 TEXT, SR2 TEXT
);
CREATE TABLE UserInfo (
    UserID INTEGER PRIMARY KEY AUTOINCREMENT, UserName TEXT, SectionCode INTEGER, UserRealName TEXT,
    IR INTEGER, BR BOOLEAN, SR TEXT
);
CREATE TABLE MachineInfo (
    MachineID INTEGER PRIMARY KEY AUTOINCREMENT, MachineName TEXT, SectionCode INTEGER, MachineRealName TEXT,
    IR INTEGER, BR BOOLEAN, SR TEXT
);
CREATE TABLE SectionInfo (
    SectionID INTEGER PRIMARY KEY AUTOINCREMENT, SectionName TEXT, ParentSectionID INTEGER,
    IR INTEGER, BR BOOLEAN, SR TEXT
);
