-- HyDrawGenData.mdb (in CUtility.DataPath): the libraries catalogue and the applications (symbol types).
CREATE TABLE Applications (
  ApplicationID INTEGER PRIMARY KEY,
  ApplicationName TEXT NOT NULL COLLATE NOCASE
);
INSERT INTO Applications (ApplicationID, ApplicationName) VALUES (1, 'Hydraulic');
INSERT INTO Applications (ApplicationID, ApplicationName) VALUES (2, 'Pneumatic');
INSERT INTO Applications (ApplicationID, ApplicationName) VALUES (3, 'Electrical');

-- One row per library. Its file is <SymbolLibraryPath>\<LibraryName>\MenuData\<DatabaseName>
-- (a subsystem library: <SubSystemDataPath>\MenuData\<DatabaseName>); its symbol files are under
-- <SymbolLibraryPath>\<LibraryPath>\Symbols. BaseLibraryID is the parent library (0 = none).
CREATE TABLE Libraries (
  LibraryID INTEGER PRIMARY KEY AUTOINCREMENT,
  LibraryName TEXT NOT NULL UNIQUE COLLATE NOCASE,
  DatabaseName TEXT,
  LibraryPath TEXT,
  IsUserData BIT NOT NULL DEFAULT 0,
  IsSubSystem BIT NOT NULL DEFAULT 0,
  BaseLibraryID INTEGER NOT NULL DEFAULT 0,
  IsDefault BIT NOT NULL DEFAULT 0
);
