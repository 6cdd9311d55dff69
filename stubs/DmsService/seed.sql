-- Stand-in for the DMS web service's database: schema and seed data, run once on first start.
CREATE TABLE DM_Utilizatori (IdUtilizator INTEGER PRIMARY KEY, Nume TEXT NOT NULL UNIQUE, Parola TEXT NOT NULL, NumeComplet TEXT);
CREATE TABLE DM_Grupuri (IdGrup INTEGER PRIMARY KEY, Denumire TEXT NOT NULL);
CREATE TABLE DM_UtilizatoriGrupuri (IdUtilizator INTEGER, IdGrup INTEGER, PRIMARY KEY (IdUtilizator, IdGrup));
CREATE TABLE DM_Drepturi (IdDrept INTEGER PRIMARY KEY, Denumire TEXT NOT NULL);
CREATE TABLE DM_Foldere (IdFolder INTEGER PRIMARY KEY, IdParinte INTEGER, Denumire TEXT NOT NULL);
CREATE TABLE DM_Fisiere (IdFisier INTEGER PRIMARY KEY, GUIDFile TEXT NOT NULL UNIQUE, IdFolder INTEGER, Denumire TEXT, Marime INTEGER DEFAULT 0, Data TEXT);
-- An access entry: a user (isUser 1) or a group (isUser 0) on a file (GUIDFile) or a folder (GUIDFile '').
CREATE TABLE DM_Acces (IdAcces INTEGER PRIMARY KEY, GUIDFile TEXT NOT NULL, IdFolder INTEGER NOT NULL, IdUserGrup INTEGER NOT NULL, isUser INTEGER NOT NULL,
	UNIQUE (GUIDFile, IdFolder, IdUserGrup, isUser));
CREATE TABLE DM_AccesDrepturi (IdAcces INTEGER, IdDrept INTEGER, PRIMARY KEY (IdAcces, IdDrept));
CREATE TABLE DM_Categorii (Id INTEGER PRIMARY KEY, Denumire TEXT NOT NULL);
CREATE TABLE DM_TipCamp (Id INTEGER PRIMARY KEY, Denumire TEXT NOT NULL);
CREATE TABLE DM_TipDetaliu (IdTipDetaliu INTEGER PRIMARY KEY, IdCategorie INTEGER, IdTipCamp INTEGER, DenumireCamp TEXT, NoDecimalDigits INTEGER DEFAULT 0,
	SQLSource TEXT DEFAULT '', Height INTEGER DEFAULT 57);
CREATE TABLE DM_Metadate (IdFisier INTEGER, IdTipDetaliu INTEGER, Valoare TEXT, ValoareData TEXT, Vizibil INTEGER DEFAULT -1, PRIMARY KEY (IdFisier, IdTipDetaliu));
CREATE TABLE Culori (Id INTEGER PRIMARY KEY, Denumire TEXT);
CREATE TABLE Departamente (Id INTEGER PRIMARY KEY, Denumire TEXT);
-- Every user and group as the client lists them: IdUserGrup, isUser (1 user, 0 group), then the shown columns.
CREATE VIEW DM_UserGrp AS
	SELECT IdUtilizator AS IdUserGrup, 1 AS isUser, NumeComplet AS Nume, 'Utilizator' AS Tip FROM DM_Utilizatori
	UNION ALL SELECT IdGrup, 0, Denumire, 'Grup' FROM DM_Grupuri;
INSERT INTO DM_Utilizatori VALUES (1, 'admin', 'admin', 'Administrator'), (2, 'ion', 'ion123', 'Ion Popescu'), (3, 'maria', 'maria123', 'Maria Ionescu');
INSERT INTO DM_Grupuri VALUES (1, 'Administratori'), (2, 'Contabilitate'), (3, 'Toti utilizatorii');
INSERT INTO DM_UtilizatoriGrupuri VALUES (1, 1), (1, 3), (2, 2), (2, 3), (3, 3);
INSERT INTO DM_Drepturi VALUES (1, 'Citire'), (2, 'Scriere'), (3, 'Stergere'), (4, 'Modificare drepturi');
INSERT INTO DM_Foldere VALUES (1, NULL, 'Radacina');
INSERT INTO DM_Acces VALUES (1, '', 1, 1, 0);
INSERT INTO DM_AccesDrepturi VALUES (1, 1), (1, 2), (1, 3), (1, 4);
INSERT INTO DM_Categorii VALUES (1, 'General'), (2, 'Clasificare');
INSERT INTO DM_TipCamp VALUES (1, 'Text'), (2, 'Numar'), (3, 'Lista'), (4, 'Data'), (5, 'Combo');
INSERT INTO Culori VALUES (1, 'Rosu'), (2, 'Verde'), (3, 'Albastru');
INSERT INTO Departamente VALUES (1, 'Contabilitate'), (2, 'Vanzari'), (3, 'Juridic');
INSERT INTO DM_TipDetaliu (IdTipDetaliu, IdCategorie, IdTipCamp, DenumireCamp, NoDecimalDigits, SQLSource) VALUES
	(1, 1, 1, 'Descriere', 0, ''),
	(2, 2, 3, 'Departament', 0, 'SELECT Id, Denumire FROM Departamente'),
	(3, 2, 5, 'Culoare', 0, 'SELECT Id, Denumire FROM Culori'),
	(4, 1, 2, 'Pagini', 0, ''),
	(5, 1, 4, 'Data document', 0, '');
