-- Location database of the climate library (MeteoSyn.sdf): the tables and columns its queries use.
-- Locations are written to Location; tblLocations and tblLocationNames are the read views of the same rows.
CREATE TABLE Location (ID uniqueidentifier NOT NULL PRIMARY KEY, WmoId nvarchar(20), Name nvarchar(255), Country nvarchar(10), State nvarchar(255), Lat float, Lon float, Alt float, TZone float, PCode nvarchar(20), DSource nvarchar(255), TStart int, TEnd int, GStart int, GEnd int, Gm float, Tm float, Fm float, FileName nvarchar(1024));
CREATE VIEW tblLocations AS SELECT ID, Name, Alt, GStart, GEnd, Lat, Lon, TZone AS Tz, FileName AS NONAME01FAKQFRT2_0, FileName AS Link, Country, NULL AS ReadDate, 1 AS TWD_MIN FROM Location WHERE Name IS NOT NULL;
CREATE VIEW tblLocationNames AS SELECT ID, Name AS Original, Name AS German, Name AS English, Name AS Spanish, Name AS Italian, Name AS Polish, Name AS Russian, Name AS Turkish, Name AS French, 1 AS Display, Country AS Countrycode FROM Location WHERE Name IS NOT NULL;
CREATE TABLE countries (ID uniqueidentifier NOT NULL PRIMARY KEY, wmo2 nvarchar(2), wmo3 nvarchar(3), deu nvarchar(100), eng nvarchar(100), fra nvarchar(100), ita nvarchar(100), esp nvarchar(100), ptg nvarchar(100), pol nvarchar(100), rus nvarchar(100));
CREATE TABLE tblGstart (gstart int, gend int);
CREATE TABLE tblMeteoSynDefaults (ID uniqueidentifier NOT NULL PRIMARY KEY, Version nvarchar(20), DateApplied datetime, Description nvarchar(255));
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000276', 'DE', 'DEU', 'Deutschland', 'Germany', 'Allemagne', 'Germania', 'Alemania', 'Alemanha', 'Niemcy', 'Германия');
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000040', 'AT', 'AUT', 'Österreich', 'Austria', 'Autriche', 'Austria', 'Austria', 'Áustria', 'Austria', 'Австрия');
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000756', 'CH', 'CHE', 'Schweiz', 'Switzerland', 'Suisse', 'Svizzera', 'Suiza', 'Suíça', 'Szwajcaria', 'Швейцария');
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000250', 'FR', 'FRA', 'Frankreich', 'France', 'France', 'Francia', 'Francia', 'França', 'Francja', 'Франция');
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000380', 'IT', 'ITA', 'Italien', 'Italy', 'Italie', 'Italia', 'Italia', 'Itália', 'Włochy', 'Италия');
INSERT INTO countries VALUES ('7a0e7c8e-3f4b-4c55-9d1a-000000000724', 'ES', 'ESP', 'Spanien', 'Spain', 'Espagne', 'Spagna', 'España', 'Espanha', 'Hiszpania', 'Испания');
INSERT INTO tblMeteoSynDefaults VALUES ('7a0e7c8e-3f4b-4c55-9d1a-100000000001', '1', '2026-01-01 00:00:00', 'Schema created by the climate library');
