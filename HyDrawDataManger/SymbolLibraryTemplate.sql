-- Templates\SymbolLibraryTemplate.mdb: an empty symbol library, copied to
-- <SymbolLibraryPath>\<lib>\MenuData\<lib>.mdb for each new library.
-- Folders of the library tree; ParentMenuID 0 = a root folder.
CREATE TABLE MenuItems (
  MenuID INTEGER PRIMARY KEY AUTOINCREMENT,
  MenuName TEXT NOT NULL,
  ParentMenuID INTEGER NOT NULL DEFAULT 0,
  SortOrder INTEGER NOT NULL DEFAULT 0
);
-- Symbols. Their files are <library Symbols folder>\<Path>\gif\<DrawingName>.gif and likewise
-- dwg\<DrawingName>.dwg and vss\<DrawingName>.vss (see LibrariesData.SymbolFilePath).
CREATE TABLE Symbols (
  SymbolID INTEGER PRIMARY KEY AUTOINCREMENT,
  DrawingName TEXT NOT NULL COLLATE NOCASE,
  MenuID INTEGER NOT NULL DEFAULT 0,
  Path TEXT NOT NULL DEFAULT '',
  ApplicationID INTEGER NOT NULL DEFAULT 0,
  ComponentTypeID INTEGER NOT NULL DEFAULT 0,
  IsStackable BIT NOT NULL DEFAULT 0,
  DateCreated DATETIME,
  DateModified DATETIME,
  DisplayOrder INTEGER,
  DateUpdated DATETIME,
  ModifiedBy TEXT
);
