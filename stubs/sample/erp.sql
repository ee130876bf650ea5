-- Sample ERP database for the SQL Server stand-in: the tables that OblaVel reads the
-- client's name from, with a few rows.
CREATE TABLE FAuxiliar (Codigo INTEGER, ValorAlfa1 TEXT, Valor3 REAL);
INSERT INTO FAuxiliar VALUES (20, NULL, 1583);
INSERT INTO FAuxiliar VALUES (29999, 'Almacenes Ejemplo S.L.', NULL);

CREATE TABLE FBascli (Codcli TEXT, Nomcli TEXT);
INSERT INTO FBascli VALUES ('0000', 'Cliente general');
INSERT INTO FBascli VALUES ('4300001', 'Transportes Ejemplo, S.A.');

CREATE TABLE FAuxil (CodAuxil INTEGER, NroAuxil INTEGER, TextAuxil TEXT);
-- Characters 44 to 58 of TextAuxil hold the section's client code.
INSERT INTO FAuxil VALUES (1, 1, 'Seccion central                            4300001');

CREATE TABLE FSeccion (Contabsec INTEGER);
INSERT INTO FSeccion VALUES (1);
