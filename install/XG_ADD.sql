-- The empty Address Finder database (XG_ADD.mdb). The build turns this into the file with the
-- sqlite3 shell; the Jet stand-in reads it as the Access database. VARCHAR(n) sizes are the
-- field sizes the programs read (DAO Field.Size); LOGICAL is Yes/No. Text compares without
-- regard to case (COLLATE NOCASE), as it does in Jet.

CREATE TABLE AddressPoint (
  [Key] INTEGER PRIMARY KEY AUTOINCREMENT,
  OSAPR VARCHAR(30) COLLATE NOCASE,
  DataType VARCHAR(50) COLLATE NOCASE,
  Department VARCHAR(100) COLLATE NOCASE,
  POBoxNum VARCHAR(10) COLLATE NOCASE,
  Organisation VARCHAR(100) COLLATE NOCASE,
  HouseNumber VARCHAR(50) COLLATE NOCASE,
  SubBuilding VARCHAR(120) COLLATE NOCASE,
  BuildingName VARCHAR(120) COLLATE NOCASE,
  Street VARCHAR(120) COLLATE NOCASE,
  DependentThoroughfare VARCHAR(80) COLLATE NOCASE,
  PostTown VARCHAR(50) COLLATE NOCASE,
  DependentLocality VARCHAR(50) COLLATE NOCASE,
  DoubleDependentLocality VARCHAR(50) COLLATE NOCASE,
  CountyName VARCHAR(50) COLLATE NOCASE,
  PostCode VARCHAR(10) COLLATE NOCASE,
  Easting DOUBLE,
  Northing DOUBLE,
  AddressPO VARCHAR(30) COLLATE NOCASE,
  ChangeType VARCHAR(30) COLLATE NOCASE,
  ChangeDate VARCHAR(10) COLLATE NOCASE,
  RMVersion VARCHAR(10) COLLATE NOCASE,
  NLPGStatus VARCHAR(20) COLLATE NOCASE,
  Start_Easting DOUBLE,
  Start_Northing DOUBLE,
  End_Easting DOUBLE,
  End_Northing DOUBLE,
  AllFields VARCHAR(255) COLLATE NOCASE,
  Display VARCHAR(255) COLLATE NOCASE,
  StreetNameInd VARCHAR(50) COLLATE NOCASE,
  StreetTypeInd VARCHAR(20) COLLATE NOCASE
);
CREATE INDEX [AddressPoint_PostCode] ON AddressPoint (PostCode) WHERE PostCode IS NOT NULL;
CREATE INDEX [AddressPoint_StreetNameInd] ON AddressPoint (StreetNameInd);
CREATE INDEX [AddressPoint_StreetTypeInd] ON AddressPoint (StreetTypeInd);
CREATE INDEX [AddressPoint_DataType] ON AddressPoint (DataType);

-- Imports land here first and are copied into AddressPoint by column name.
CREATE TABLE EmptyAddressPoint (
  OSAPR VARCHAR(30) COLLATE NOCASE,
  DataType VARCHAR(50) COLLATE NOCASE,
  Department VARCHAR(100) COLLATE NOCASE,
  POBoxNum VARCHAR(10) COLLATE NOCASE,
  Organisation VARCHAR(100) COLLATE NOCASE,
  HouseNumber VARCHAR(50) COLLATE NOCASE,
  SubBuilding VARCHAR(120) COLLATE NOCASE,
  BuildingName VARCHAR(120) COLLATE NOCASE,
  Street VARCHAR(120) COLLATE NOCASE,
  DependentThoroughfare VARCHAR(80) COLLATE NOCASE,
  PostTown VARCHAR(50) COLLATE NOCASE,
  DependentLocality VARCHAR(50) COLLATE NOCASE,
  DoubleDependentLocality VARCHAR(50) COLLATE NOCASE,
  CountyName VARCHAR(50) COLLATE NOCASE,
  PostCode VARCHAR(10) COLLATE NOCASE,
  Easting DOUBLE,
  Northing DOUBLE,
  AddressPO VARCHAR(30) COLLATE NOCASE,
  ChangeType VARCHAR(30) COLLATE NOCASE,
  ChangeDate VARCHAR(10) COLLATE NOCASE,
  RMVersion VARCHAR(10) COLLATE NOCASE,
  NLPGStatus VARCHAR(20) COLLATE NOCASE,
  Start_Easting DOUBLE,
  Start_Northing DOUBLE,
  End_Easting DOUBLE,
  End_Northing DOUBLE
);

-- The word index: one row per word of each indexed field.
CREATE TABLE AddressPointLUT (
  [Key] LONG,
  [Text] VARCHAR(50) COLLATE NOCASE
);
CREATE INDEX [AddressPointLUT_Text] ON AddressPointLUT ([Text]);

CREATE TABLE AddressTextFrequency (
  [Text] VARCHAR(50) COLLATE NOCASE,
  [Number] LONG
);
CREATE INDEX [AddressTextFrequency_Text] ON AddressTextFrequency ([Text]);

-- Which AddressPoint fields are indexed, in the order they make up AllFields and Display, and
-- the Address Point NTF code that fills each field. Column order matters: the setup program adds
-- its DATATYPE row by position.
CREATE TABLE AddressFieldsToIndex (
  Description VARCHAR(50) COLLATE NOCASE,
  FieldName VARCHAR(50) COLLATE NOCASE,
  [Index] LOGICAL,
  OneWord LOGICAL,
  KeyField LOGICAL,
  NTF VARCHAR(2) COLLATE NOCASE
);
INSERT INTO AddressFieldsToIndex VALUES ('Address Point reference', 'OSAPR', 0, 0, 1, 'OA');
INSERT INTO AddressFieldsToIndex VALUES ('Organisation', 'Organisation', 1, 0, 0, 'ON');
INSERT INTO AddressFieldsToIndex VALUES ('Department', 'Department', 1, 0, 0, 'DP');
INSERT INTO AddressFieldsToIndex VALUES ('PO Box', 'POBoxNum', 1, 0, 0, 'PB');
INSERT INTO AddressFieldsToIndex VALUES ('Sub-building', 'SubBuilding', 1, 0, 0, 'SB');
INSERT INTO AddressFieldsToIndex VALUES ('Building name', 'BuildingName', 1, 0, 0, 'BD');
INSERT INTO AddressFieldsToIndex VALUES ('Building number', 'HouseNumber', 1, 0, 0, 'BN');
INSERT INTO AddressFieldsToIndex VALUES ('Dependent thoroughfare', 'DependentThoroughfare', 1, 0, 0, 'DR');
INSERT INTO AddressFieldsToIndex VALUES ('Street', 'Street', 1, 0, 0, 'TN');
INSERT INTO AddressFieldsToIndex VALUES ('Double dependent locality', 'DoubleDependentLocality', 1, 0, 0, 'DD');
INSERT INTO AddressFieldsToIndex VALUES ('Dependent locality', 'DependentLocality', 1, 0, 0, 'DL');
INSERT INTO AddressFieldsToIndex VALUES ('Post town', 'PostTown', 1, 0, 0, 'PT');
INSERT INTO AddressFieldsToIndex VALUES ('County', 'CountyName', 1, 0, 0, 'CN');
INSERT INTO AddressFieldsToIndex VALUES ('Postcode', 'PostCode', 1, 1, 0, 'PC');
INSERT INTO AddressFieldsToIndex VALUES ('Status flag', 'AddressPO', 0, 0, 0, 'SF');
INSERT INTO AddressFieldsToIndex VALUES ('Change type', 'ChangeType', 0, 0, 0, 'CT');
INSERT INTO AddressFieldsToIndex VALUES ('Change date', 'ChangeDate', 0, 0, 0, 'CD');
INSERT INTO AddressFieldsToIndex VALUES ('Royal Mail version', 'RMVersion', 0, 0, 0, 'RV');
INSERT INTO AddressFieldsToIndex VALUES ('Easting', 'Easting', 0, 0, 0, 'X');
INSERT INTO AddressFieldsToIndex VALUES ('Northing', 'Northing', 0, 0, 0, 'Y');

-- One row per custom data type: where its records come from and which fields map to what.
-- Spatial fields 1/2 are the point, 3/4 the top left (Start_) and 5/6 the bottom right (End_).
CREATE TABLE CustomDBsDefinition (
  DataType VARCHAR(50) COLLATE NOCASE PRIMARY KEY NOT NULL,
  DataText VARCHAR(255) COLLATE NOCASE,
  DataBaseLocation VARCHAR(255) COLLATE NOCASE,
  WebGeneralURL VARCHAR(255) COLLATE NOCASE,
  TableName VARCHAR(100) COLLATE NOCASE,
  SearchField1 VARCHAR(64) COLLATE NOCASE,
  SearchField2 VARCHAR(64) COLLATE NOCASE,
  SearchField3 VARCHAR(64) COLLATE NOCASE,
  SearchField4 VARCHAR(64) COLLATE NOCASE,
  SearchField5 VARCHAR(64) COLLATE NOCASE,
  SearchField6 VARCHAR(64) COLLATE NOCASE,
  KeyField1 LOGICAL,
  KeyField2 LOGICAL,
  KeyField3 LOGICAL,
  KeyField4 LOGICAL,
  KeyField5 LOGICAL,
  KeyField6 LOGICAL,
  SpatialField1 VARCHAR(64) COLLATE NOCASE,
  SpatialField2 VARCHAR(64) COLLATE NOCASE,
  SpatialField3 VARCHAR(64) COLLATE NOCASE,
  SpatialField4 VARCHAR(64) COLLATE NOCASE,
  SpatialField5 VARCHAR(64) COLLATE NOCASE,
  SpatialField6 VARCHAR(64) COLLATE NOCASE,
  FeatureType VARCHAR(1) COLLATE NOCASE
);

-- Saved query exported to dBASE IV for MapInfo: short field names, E and N in metres.
CREATE VIEW QryMakeMapTable AS
  SELECT [Key] AS AP_KEY, DataType AS DATATYPE, PostCode AS POSTCODE, AllFields AS ADDRESS,
         Easting / 10.0 AS E, Northing / 10.0 AS N
  FROM AddressPoint
  WHERE Easting IS NOT NULL AND Northing IS NOT NULL;
