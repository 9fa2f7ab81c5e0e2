-- The catalogue of CAD files (GeometryData.mdb): tables and columns as GeometryData's SQL names them.
-- Names compare without case, as in the office database engine.
CREATE TABLE Category (CategoryID INTEGER PRIMARY KEY AUTOINCREMENT, CategoryName TEXT COLLATE NOCASE);
CREATE TABLE FolderPath (ID INTEGER PRIMARY KEY AUTOINCREMENT, FolderPath TEXT COLLATE NOCASE, isWebFolder BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE SubFolders (SubFolderID INTEGER PRIMARY KEY AUTOINCREMENT, FolderName TEXT COLLATE NOCASE, FolderID INTEGER REFERENCES FolderPath (ID));
CREATE TABLE CADFiles (ID INTEGER PRIMARY KEY AUTOINCREMENT, FileName TEXT COLLATE NOCASE, CategoryID INTEGER REFERENCES Category (CategoryID), SubFolderID INTEGER REFERENCES SubFolders (SubFolderID));
CREATE TABLE ComponentCADFile (FileID INTEGER REFERENCES CADFiles (ID), CompID INTEGER);
