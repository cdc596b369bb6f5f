-- Engine database: the engines that updates bring (Motor, Components) and the user's profiles.
-- The build makes Motoare.mdb beside App.exe from this file.
CREATE TABLE Motor (Description TEXT, EngineName TEXT, ID INTEGER PRIMARY KEY, EngineType BOOLEAN, Guide TEXT, Firstpg TEXT, Pagenum INTEGER, Succesmsg TEXT, Lastpg TEXT);
CREATE TABLE Components (ID INTEGER, ID_Motor INTEGER, Caption TEXT, Category TEXT, CompType TEXT, Name TEXT, Nextpgbut TEXT, Purpose TEXT, NrPag INTEGER, Other TEXT, Indexcomp TEXT);
CREATE TABLE SProfile (SID INTEGER PRIMARY KEY, Link TEXT, Title TEXT, Description TEXT, Keywords TEXT, Comments TEXT);
CREATE TABLE UProfile (UID INTEGER PRIMARY KEY, Name TEXT, Surname TEXT, Email TEXT, Country TEXT, SP TEXT, Address TEXT, Occupation TEXT, Telephone TEXT, CName TEXT);
