-- Stand-in for Microsoft SQL Server for this project's tests and runs: XL's configuration database
-- (T-SQL, run through the stand-in's own translation); $(XL_DB) is the XL company database's name.
CREATE TABLE CDN.Bazy (Baz_BazId int IDENTITY(1,1) NOT NULL PRIMARY KEY, Baz_Nazwa varchar(50) NOT NULL, Baz_NazwaBazy varchar(128) NOT NULL,
  Baz_Nieaktywna smallint DEFAULT 0)
GO
INSERT INTO CDN.Bazy (Baz_Nazwa, Baz_NazwaBazy) VALUES ('Firma', '$(XL_DB)')
