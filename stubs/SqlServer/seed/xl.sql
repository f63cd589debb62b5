-- Stand-in for Microsoft SQL Server for this project's tests and runs: the XL company database
-- (T-SQL, run through the stand-in's own translation). Only the columns this project's files use.
CREATE TABLE CDN.Firma (Frm_GIDTyp int DEFAULT 0, Frm_GIDFirma int DEFAULT 0, Frm_GIDNumer int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  Frm_NIP varchar(20) DEFAULT '', Frm_Nazwa1 varchar(255) DEFAULT '')
CREATE TABLE CDN.Nazwy (Naz_GIDNumer int IDENTITY(1,1) NOT NULL PRIMARY KEY, Naz_GIDTyp int NOT NULL, Naz_GIDFirma int DEFAULT 0,
  Naz_Nazwa varchar(255) NOT NULL, Naz_Archiwalny smallint DEFAULT 0)
-- kept by the XL API stand-in (stubs/CdnXl): operators and collective decrees with their entries
CREATE TABLE CDN.Operatorzy (Ope_OpeID int IDENTITY(1,1) NOT NULL PRIMARY KEY, Ope_Kod varchar(20) NOT NULL, Ope_Haslo varchar(100) DEFAULT '')
CREATE TABLE CDN.DekretyNag (DkN_GIDNumer int IDENTITY(1,1) NOT NULL PRIMARY KEY, DkN_GIDFirma int DEFAULT 0, DkN_Data datetime NULL,
  DkN_DataDokumentu datetime NULL, DkN_Dziennik varchar(50) DEFAULT '', DkN_Bufor varchar(20) DEFAULT '', DkN_Opis varchar(1024) DEFAULT '',
  DkN_KwotaDebet decimal(15,2) DEFAULT 0, DkN_KwotaCredit decimal(15,2) DEFAULT 0, DkN_Zamkniety smallint DEFAULT 0)
CREATE TABLE CDN.DekretyElem (DkE_DkEId int IDENTITY(1,1) NOT NULL PRIMARY KEY, DkE_DkNId int NOT NULL, DkE_Data datetime NULL,
  DkE_DataDokumentu datetime NULL, DkE_Kwota decimal(15,2) DEFAULT 0, DkE_NumerDokumentu varchar(50) DEFAULT '', DkE_KontoDebet varchar(50) DEFAULT '',
  DkE_KontoCredit varchar(50) DEFAULT '', DkE_Opis varchar(1024) DEFAULT '')
GO
INSERT INTO CDN.Operatorzy (Ope_Kod) VALUES ('Admin')
