-- The site's database: the dictionary of countries, its CountryDictionary view, and what the admin
-- site's user may do on each table. The start script loads it into a new database.
CREATE TABLE tblCountryDictionary (
  DictionaryID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CountryID INT NOT NULL,
  Name VARCHAR(100) NOT NULL,
  Summary VARCHAR(255),
  Details TEXT,
  LanguageID INT NOT NULL,
  UserID_Add INT,
  Date_Add DATETIME,
  UserID_Edit INT,
  Date_Edit DATETIME
) CHARACTER SET utf8mb4;

INSERT INTO tblCountryDictionary (CountryID, Name, Summary, Details, LanguageID, UserID_Add, Date_Add, UserID_Edit, Date_Edit) VALUES
  (1, 'France', 'Wine & <cheese>', 'Paris, Lyon and "the Riviera".', 1, 7, '2024-03-05 14:30:00', 8, '2024-06-01 09:15:00'),
  (2, 'Côte d''Ivoire', 'West Africa', 'Abidjan and Yamoussoukro.', 2, 7, '2024-04-10 08:00:00', NULL, NULL);

CREATE VIEW CountryDictionary AS
  SELECT DictionaryID, CountryID, Name, Summary, Details, LanguageID, UserID_Add, Date_Add, UserID_Edit, Date_Edit
  FROM tblCountryDictionary;

CREATE TABLE TablePermissions (
  TableName VARCHAR(64) NOT NULL PRIMARY KEY,
  CanAdd BOOLEAN NOT NULL DEFAULT FALSE,
  CanEdit BOOLEAN NOT NULL DEFAULT FALSE,
  CanDelete BOOLEAN NOT NULL DEFAULT FALSE
);

INSERT INTO TablePermissions (TableName) VALUES ('CountryDictionary');
