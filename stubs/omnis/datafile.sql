-- Stand-in for a TordeDor datafile (.df1): an SQLite file made from this text with
--   sqlite3 <file>.df1 < datafile.sql
-- that the stand-in "OMNIS ODBC Driver" (Debian's SQLite ODBC driver) reads.
CREATE TABLE Clients (Code TEXT, Name TEXT, City TEXT, CreditLimit DOUBLE, Blocked TEXT, Created DATE, Invoices INTEGER, Turnover TEXT);
INSERT INTO Clients VALUES ('C001', 'Bakkerij Peeters', 'Antwerpen', 2500.5, 'no', '2019-03-01', 12, '1234567890123');
INSERT INTO Clients VALUES ('C002', 'Smith & Sons', 'Cambridge', 10000, 'yes', '2021-11-15', 3, '45000');
INSERT INTO Clients VALUES ('C003', 'Dupont SA', NULL, 0, 'no', '2024-06-30', 0, NULL);
CREATE TABLE Suppliers (Code TEXT, Name TEXT, Balance DOUBLE, LastOrder DATE, Active TEXT);
INSERT INTO Suppliers VALUES ('S001', 'Meelfabriek Noord', -1520.75, '2026-11-02', 'true');
INSERT INTO Suppliers VALUES ('S002', 'Ovenbouw BV', 0, '2025-01-20', 'false');
