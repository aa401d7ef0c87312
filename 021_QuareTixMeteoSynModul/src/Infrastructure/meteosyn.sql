-- Location database of the location picker (meteosyn.sdf): the tables and columns its queries use.
CREATE TABLE countries (ID uniqueidentifier NOT NULL PRIMARY KEY, wmo2 nvarchar(2), wmo3 nvarchar(3), deu nvarchar(100), eng nvarchar(100), fra nvarchar(100), ita nvarchar(100), esp nvarchar(100), pol nvarchar(100), rus nvarchar(100));
CREATE TABLE locations (ID uniqueidentifier NOT NULL PRIMARY KEY, WmoId nvarchar(20), Name nvarchar(255), Country nvarchar(10), State nvarchar(255), Lat float, Lon float, Alt float, TZone float, PCode nvarchar(20), DSource nvarchar(255), TStart int, TEnd int, GStart int, GEnd int, Gm float, Tm float, Fm float, FileName nvarchar(1024));
CREATE TABLE Bounding (ID uniqueidentifier NOT NULL PRIMARY KEY, West float, East float, North float, South float, Iso2 nvarchar(2));
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000276', 'DE', 'DEU', 'Deutschland', 'Germany', 'Allemagne', 'Germania', 'Alemania', 'Niemcy', 'Германия');
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000040', 'AT', 'AUT', 'Österreich', 'Austria', 'Autriche', 'Austria', 'Austria', 'Austria', 'Австрия');
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000756', 'CH', 'CHE', 'Schweiz', 'Switzerland', 'Suisse', 'Svizzera', 'Suiza', 'Szwajcaria', 'Швейцария');
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000250', 'FR', 'FRA', 'Frankreich', 'France', 'France', 'Francia', 'Francia', 'Francja', 'Франция');
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000380', 'IT', 'ITA', 'Italien', 'Italy', 'Italie', 'Italia', 'Italia', 'Włochy', 'Италия');
INSERT INTO countries VALUES ('3c1d5a52-7a4e-4a8e-9d61-000000000724', 'ES', 'ESP', 'Spanien', 'Spain', 'Espagne', 'Spagna', 'España', 'Hiszpania', 'Испания');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000276', 5.87, 15.04, 55.06, 47.27, 'DE');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000040', 9.53, 17.16, 49.02, 46.37, 'AT');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000756', 5.96, 10.49, 47.81, 45.82, 'CH');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000250', -5.14, 9.56, 51.09, 41.33, 'FR');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000380', 6.63, 18.52, 47.09, 35.49, 'IT');
INSERT INTO Bounding VALUES ('3c1d5a52-7a4e-4a8e-9d61-100000000724', -9.3, 4.33, 43.79, 36.0, 'ES');
