-- The sample database "Exemplo" of the README's example and the report tests (SQLite DDL): the
-- stand-in for SQL Server creates it from this script on first use.
CREATE TABLE Lojas (Loja int NOT NULL PRIMARY KEY, Nome nvarchar(40) COLLATE NOCASE NULL);
INSERT INTO Lojas VALUES (3, 'Porto'), (7, 'Lisboa');
CREATE TABLE Clientes (Cliente nvarchar(10) COLLATE NOCASE NOT NULL PRIMARY KEY, Nome nvarchar(40) COLLATE NOCASE NULL);
INSERT INTO Clientes VALUES ('C001', 'Ana'), ('C002', 'Bruno'), ('C003', 'Carla');
CREATE TABLE Zonas (Zona nvarchar(20) COLLATE NOCASE NOT NULL, Pais nvarchar(2) COLLATE NOCASE NOT NULL);
INSERT INTO Zonas VALUES ('Norte', 'PT'), ('Sul', 'PT'), ('Galiza', 'ES');
