-- Stands in for SQL Server's licence database isiLic: a test stand-in that speaks TDS and hands SQL to SQLite.
-- Schema only, SQLite DDL: no licence and no machine rows, so the licence check always refuses.
CREATE TABLE isi_Aplicacao (Aplicacao_Id int NOT NULL PRIMARY KEY, Aplicacao_UltimaVersao nvarchar(25) COLLATE NOCASE NULL);
CREATE TABLE isi_Cliente (Cliente_Id int NOT NULL PRIMARY KEY, Cliente_Nome nvarchar(100) COLLATE NOCASE NULL);
CREATE TABLE isi_Distribuidores (Distribuidor_Id int NOT NULL PRIMARY KEY, Distribuidor_Nome nvarchar(100) COLLATE NOCASE NULL);
CREATE TABLE isi_Licenca (Licenca_Id int NOT NULL PRIMARY KEY, Aplicacao_Id int NOT NULL, Cliente_Id int NULL, Dist_Id int NULL,
  Licenca_Senha nvarchar(50) COLLATE NOCASE NULL, Licenca_Versao nvarchar(25) COLLATE NOCASE NULL, Licenca_NPostos int NULL,
  Licenca_DataValidade datetime NULL, Licenca_Modulos nvarchar(255) COLLATE NOCASE NULL);
CREATE TABLE isi_Equipamentos (Aplicacao_Id int NOT NULL, Licenca_Id int NOT NULL,
  Equipamento_Processador_SerialNumber nvarchar(100) COLLATE NOCASE NOT NULL, Equipamento_MotherBoard_SerialNumber nvarchar(100) COLLATE NOCASE NOT NULL,
  Equipamento_Disco_SerialNumber nvarchar(100) COLLATE NOCASE NOT NULL, Equipamento_NomeMaquina nvarchar(100) COLLATE NOCASE NULL);
CREATE TABLE isi_Acesso (Acesso_Processador_SerialNumber nvarchar(100) COLLATE NOCASE NULL, Acesso_MotherBoard_SerialNumber nvarchar(100) COLLATE NOCASE NULL,
  Acesso_Disco_SerialNumber nvarchar(100) COLLATE NOCASE NULL, Acesso_Data datetime NULL, Aplicacao_Id int NULL,
  Acesso_Versao nvarchar(25) COLLATE NOCASE NULL, Acesso_VersaoOS nvarchar(100) COLLATE NOCASE NULL);
