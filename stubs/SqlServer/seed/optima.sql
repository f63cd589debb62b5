-- Stand-in for Microsoft SQL Server for this project's tests and runs: the Optima company database
-- (T-SQL, run through the stand-in's own translation: SqlServer.exe --seed DB optima.sql).
-- Only the columns this project's files read and write; add columns here as needed.
CREATE TABLE CDN.TraNag (TrN_TrNID int IDENTITY(1,1) NOT NULL PRIMARY KEY, TrN_TypDokumentu int DEFAULT 0, TrN_Rodzaj int DEFAULT 0,
  TrN_NumerPelny varchar(30) DEFAULT '', TrN_NumerObcy varchar(30) DEFAULT '', TrN_DataDok datetime NULL, TrN_DataWys datetime NULL,
  TrN_DataOpe datetime NULL, TrN_Bufor smallint DEFAULT 0, TrN_ZwroconoCalaIlosc smallint DEFAULT 0, TrN_FPlId int NULL,
  TrN_MagZrdId int NULL, TrN_OpeModID int NULL, TrN_Opis varchar(1024) DEFAULT '', TrN_PodNazwa1 varchar(255) DEFAULT '',
  TrN_RazemNetto decimal(15,2) DEFAULT 0, TrN_DDfId int NULL, TrN_NumerNr int DEFAULT 0, TrN_PodId int NULL, TrN_Korekta smallint DEFAULT 0,
  TrN_OryginalId int NULL)
CREATE TABLE CDN.TraElem (TrE_TrEID int IDENTITY(1,1) NOT NULL PRIMARY KEY, TrE_TrNId int NOT NULL, TrE_TwrId int NOT NULL, TrE_MagId int NULL,
  TrE_Ilosc decimal(15,4) DEFAULT 0, TrE_IloscJM decimal(15,4) DEFAULT 0, TrE_JM varchar(20) NULL, TrE_TwrOpis varchar(1024) DEFAULT '',
  TrE_Cena decimal(15,4) DEFAULT 0, TrE_WartoscNetto decimal(15,2) DEFAULT 0)
CREATE TABLE CDN.TraSElem (TrS_TrSID int IDENTITY(1,1) NOT NULL PRIMARY KEY, TrS_TrEID int NOT NULL, TrS_TrSIdDost int NULL, TrS_TrEIdWydania int DEFAULT 0,
  TrS_TwrId int NULL, TrS_MagId int NULL, TrS_Rodzaj int DEFAULT 0, TrS_DataOpe datetime NULL, TrS_Ilosc decimal(15,4) DEFAULT 0,
  TrS_Wartosc decimal(15,2) DEFAULT 0)
CREATE TABLE CDN.TraSElemCechy (TsC_TrSID int NOT NULL PRIMARY KEY,
  TsC_Cecha1_DeAId int, TsC_Cecha1_Format int, TsC_Cecha1_Kod varchar(40), TsC_Cecha1_Wartosc varchar(1024),
  TsC_Cecha2_DeAId int, TsC_Cecha2_Format int, TsC_Cecha2_Kod varchar(40), TsC_Cecha2_Wartosc varchar(1024),
  TsC_Cecha3_DeAId int, TsC_Cecha3_Format int, TsC_Cecha3_Kod varchar(40), TsC_Cecha3_Wartosc varchar(1024),
  TsC_Cecha4_DeAId int, TsC_Cecha4_Format int, TsC_Cecha4_Kod varchar(40), TsC_Cecha4_Wartosc varchar(1024),
  TsC_Cecha5_DeAId int, TsC_Cecha5_Format int, TsC_Cecha5_Kod varchar(40), TsC_Cecha5_Wartosc varchar(1024),
  TsC_Cecha6_DeAId int, TsC_Cecha6_Format int, TsC_Cecha6_Kod varchar(40), TsC_Cecha6_Wartosc varchar(1024),
  TsC_Cecha7_DeAId int, TsC_Cecha7_Format int, TsC_Cecha7_Kod varchar(40), TsC_Cecha7_Wartosc varchar(1024),
  TsC_Cecha8_DeAId int, TsC_Cecha8_Format int, TsC_Cecha8_Kod varchar(40), TsC_Cecha8_Wartosc varchar(1024),
  TsC_Cecha9_DeAId int, TsC_Cecha9_Format int, TsC_Cecha9_Kod varchar(40), TsC_Cecha9_Wartosc varchar(1024),
  TsC_Cecha10_DeAId int, TsC_Cecha10_Format int, TsC_Cecha10_Kod varchar(40), TsC_Cecha10_Wartosc varchar(1024))
CREATE TABLE CDN.TrasElemDost (TsD_TsDId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TsD_TrSId int NOT NULL)
CREATE TABLE CDN.TraNagRelacje (TrR_TrRId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TrR_TrNId int NOT NULL, TrR_TrNTyp int NOT NULL, TrR_FaId int NOT NULL, TrR_FaTyp int NOT NULL)
CREATE TABLE CDN.Towary (Twr_TwrId int IDENTITY(1,1) NOT NULL PRIMARY KEY, Twr_Kod varchar(50) NOT NULL, Twr_Nazwa varchar(255) DEFAULT '',
  Twr_EAN varchar(20) DEFAULT '', Twr_JM varchar(20) DEFAULT 'szt', Twr_Typ smallint DEFAULT 1, Twr_Produkt smallint DEFAULT 0,
  Twr_TwCNumer int DEFAULT 1)
CREATE TABLE CDN.TwrCeny (TwC_TwCID int IDENTITY(1,1) NOT NULL PRIMARY KEY, TwC_TwrID int NOT NULL, TwC_TwCNumer int NOT NULL, TwC_Wartosc decimal(15,2) DEFAULT 0,
  TwC_Waluta varchar(3) DEFAULT 'PLN')
CREATE TABLE CDN.TwrJMZ (TwJZ_TwJZId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TwJZ_TwrID int NOT NULL, TwJZ_JM varchar(20) NOT NULL,
  TwJZ_JMPrzelicznikL decimal(15,4) DEFAULT 1, TwJZ_JMPrzelicznikM decimal(15,4) DEFAULT 1)
CREATE TABLE CDN.DefAtrybuty (DeA_DeAId int IDENTITY(1,1) NOT NULL PRIMARY KEY, DeA_Kod varchar(40) NOT NULL, DeA_Format int DEFAULT 1)
CREATE TABLE CDN.TwrAtrybuty (TwA_TwAId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TwA_TwrId int NOT NULL, TwA_DeAId int NOT NULL, TwA_WartoscTxt varchar(1024) NULL,
  TwA_CzyObowiazkowyDostawy smallint DEFAULT 0)
CREATE TABLE CDN.DokAtrybuty (DAt_DAtId int IDENTITY(1,1) NOT NULL PRIMARY KEY, DAt_TrNId int NOT NULL, DAt_DeAId int NOT NULL, DAt_WartoscTxt varchar(1024) NULL)
CREATE TABLE CDN.FormyPlatnosci (FPl_FPlId int IDENTITY(1,1) NOT NULL PRIMARY KEY, FPl_Nazwa varchar(40) NOT NULL)
CREATE TABLE CDN.Magazyny (Mag_MagId int IDENTITY(1,1) NOT NULL PRIMARY KEY, Mag_Symbol varchar(20) NOT NULL, Mag_Nazwa varchar(50) DEFAULT '')
CREATE TABLE CDN.ProdReceptury (PdR_PdRId int IDENTITY(1,1) NOT NULL PRIMARY KEY, PdR_TwrId int NOT NULL, PdR_Kod varchar(50) NOT NULL, PdR_Nazwa varchar(255) DEFAULT '',
  PdR_JM varchar(20) DEFAULT 'szt', PdR_Ilosc decimal(15,4) DEFAULT 1, PdR_Domyslna smallint DEFAULT 0)
CREATE TABLE CDN.ProdSkladniki (PdS_PdSId int IDENTITY(1,1) NOT NULL PRIMARY KEY, PdS_PdRId int NOT NULL, PdS_TwrId int NOT NULL, PdS_MagId int NOT NULL,
  PdS_ProdId int NULL, PdS_Ilosc decimal(15,4) DEFAULT 0, PdS_IloscJM decimal(15,4) DEFAULT 0, PdS_Jm varchar(20) DEFAULT 'szt',
  PdS_JMPrzelicznikL decimal(15,4) DEFAULT 1, PdS_JMPrzelicznikM decimal(15,4) DEFAULT 1)
CREATE TABLE CDN.TwrZasoby (TwZ_TwZId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TwZ_TwrId int NOT NULL, TwZ_MagId int NOT NULL, TwZ_TrSIdDost int NULL,
  TwZ_Data datetime NULL, TwZ_Ilosc decimal(15,4) DEFAULT 0, TwZ_Wartosc decimal(15,2) DEFAULT 0)
CREATE TABLE CDN.TwrIlosci (TwI_TwIId int IDENTITY(1,1) NOT NULL PRIMARY KEY, TwI_TwrId int NOT NULL, TwI_MagId int NOT NULL, TwI_Data datetime NOT NULL,
  TwI_Ilosc decimal(15,4) DEFAULT 0, TwI_Rezerwacje decimal(15,4) DEFAULT 0, TwI_Braki decimal(15,4) DEFAULT 0)
CREATE TABLE CDN.Kontrahenci (Knt_KntId int IDENTITY(1,1) NOT NULL PRIMARY KEY, Knt_Kod varchar(50) NOT NULL, Knt_Nazwa1 varchar(255) DEFAULT '')
CREATE TABLE CDN.DefinicjeDokumentow (DDf_DDfID int IDENTITY(1,1) NOT NULL PRIMARY KEY, DDf_Symbol varchar(20) NOT NULL, DDf_Nazwa varchar(100) DEFAULT '',
  DDf_Klasa int DEFAULT 0)
CREATE TABLE CDN.Operatorzy (Ope_OpeID int IDENTITY(1,1) NOT NULL PRIMARY KEY, Ope_Kod varchar(20) NOT NULL, Ope_Nazwisko varchar(100) DEFAULT '',
  Ope_Haslo varchar(100) DEFAULT '')
GO
-- what a plain start needs: one operator (no password), one warehouse, one contractor, the document definitions
INSERT INTO CDN.Operatorzy (Ope_Kod, Ope_Nazwisko) VALUES ('ADMIN', 'Administrator')
INSERT INTO CDN.Magazyny (Mag_Symbol, Mag_Nazwa) VALUES ('MAGAZYN', 'Magazyn główny')
INSERT INTO CDN.Kontrahenci (Knt_Kod, Knt_Nazwa1) VALUES ('NIEOKREŚLONY', 'Kontrahent nieokreślony')
INSERT INTO CDN.DefinicjeDokumentow (DDf_Symbol, DDf_Nazwa, DDf_Klasa) VALUES ('PW', 'Przyjęcie wewnętrzne', 303), ('RW', 'Rozchód wewnętrzny', 304),
  ('PAKOR', 'Korekta paragonu', 305), ('WZ', 'Wydanie zewnętrzne', 306)
