-- The main database's tables that KrKaAssist and SBBaseLib use, in Access DDL (run one
-- statement at a time there); start.sh makes the SQLite file behind the Access ODBC stand-in from it.
CREATE TABLE GP (
    GPID INTEGER CONSTRAINT PK_GP PRIMARY KEY,
    GPName TEXT(100),
    GPVorname TEXT(50),
    GPFaName TEXT(100),
    PLZ TEXT(10),
    Ort TEXT(50),
    Strasse TEXT(100),
    GPBemerkung LONGTEXT
);
CREATE TABLE GPKrKa (
    GPID INTEGER CONSTRAINT PK_GPKrKa PRIMARY KEY,
    KrKaIK INTEGER,
    KrKaTyp INTEGER,
    KrKaSubTyp INTEGER
);
CREATE TABLE GPGr (
    GPGrID INTEGER CONSTRAINT PK_GPGr PRIMARY KEY,
    GPGruppe TEXT(100),
    GPGrBesch TEXT(255),
    SysDS YESNO
);
CREATE TABLE GPGPGr (
    GPID INTEGER,
    GPGrID INTEGER,
    CONSTRAINT PK_GPGPGr PRIMARY KEY (GPID, GPGrID)
);
