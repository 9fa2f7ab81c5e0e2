-- ComponentData.mdb (in CUtility.DataPath): component types, models, their property values,
-- manufacturers, and the links between models and the symbols of the libraries.
CREATE TABLE ComponentTypes (
  ComponentTypeID INTEGER PRIMARY KEY AUTOINCREMENT,
  ComponentType TEXT NOT NULL COLLATE NOCASE,
  ApplicationID INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE Manufacturers (
  ManufacturerID INTEGER PRIMARY KEY AUTOINCREMENT,
  Manufacturer TEXT NOT NULL UNIQUE COLLATE NOCASE
);
CREATE TABLE Models (
  ModelCodeID INTEGER PRIMARY KEY AUTOINCREMENT,
  ModelCode TEXT NOT NULL COLLATE NOCASE,
  Description TEXT,
  ManufacturerID INTEGER NOT NULL DEFAULT 0,
  ComponentTypeID INTEGER NOT NULL DEFAULT 0
);
-- Property definitions; ComponentTypeID 0 = a property of every component type.
CREATE TABLE Properties (
  PropertyID INTEGER PRIMARY KEY AUTOINCREMENT,
  InternalName TEXT NOT NULL UNIQUE COLLATE NOCASE,
  DisplayName TEXT,
  DataType TEXT,
  SortOrder INTEGER NOT NULL DEFAULT 0,
  ComponentTypeID INTEGER NOT NULL DEFAULT 0
);
INSERT INTO Properties (InternalName, DisplayName, DataType, SortOrder) VALUES ('ProductionTestTime', 'Production Test Time', 'Integer', 1);
CREATE TABLE PropertyValues (
  ModelCodeID INTEGER NOT NULL,
  PropertyID INTEGER NOT NULL,
  PropertyValue TEXT,
  PRIMARY KEY (ModelCodeID, PropertyID)
);
-- A model linked to a symbol (bare drawing name) of a library (LibraryID of HyDrawGenData).
CREATE TABLE ModelSymbolLinks (
  ModelCodeID INTEGER NOT NULL,
  DrawingName TEXT NOT NULL COLLATE NOCASE,
  LibraryID INTEGER NOT NULL,
  PRIMARY KEY (ModelCodeID, DrawingName, LibraryID)
);
