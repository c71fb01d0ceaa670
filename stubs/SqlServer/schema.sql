-- Sample accounting database for the SQL Server stand-in (server.py): the tables the
-- price viewer's SQL names, in their plainest form, with a few rows.
-- SADEPO has no Inactivo column: frmConectarBD adds it on the first run.

CREATE TABLE SACONF (
    Descrip   NVARCHAR(60),
    Nroserial NVARCHAR(20),
    Factor    FLOAT,
    FactorM   FLOAT,
    IdVersion INT
);
INSERT INTO SACONF VALUES ('COMERCIAL DEMO C.A.', 'PRIC00012345', 36.5, 40.0, 9);

CREATE TABLE SADEPO (
    CodUbic NVARCHAR(10) PRIMARY KEY,
    Descrip NVARCHAR(40)
);
INSERT INTO SADEPO VALUES ('01', 'ALMACEN PRINCIPAL');
INSERT INTO SADEPO VALUES ('02', 'DEPOSITO NORTE');

CREATE TABLE SAPROD (
    CodProd NVARCHAR(15) PRIMARY KEY,
    Descrip NVARCHAR(40)
);
INSERT INTO SAPROD VALUES ('P001', 'ARROZ BLANCO 1 KG');
INSERT INTO SAPROD VALUES ('P002', 'HARINA DE MAIZ 1 KG');
INSERT INTO SAPROD VALUES ('P003', 'ACEITE VEGETAL 1 L');
