-- Sample accounting database for the SQL Server stand-in (server.py): the tables the price
-- viewer's SQL names, in their plainest form, with a few rows. SADEPO already has the Inactivo
-- column that frmConectarBD adds on the first run (its ALTER TABLE then fails and is ignored).

CREATE TABLE SACONF (
    Descrip   VARCHAR(60),
    Nroserial VARCHAR(20),
    Factor    DECIMAL(18,2),
    FactorM   DECIMAL(18,2),
    IdVersion INT
);
INSERT INTO SACONF VALUES ('COMERCIAL DEMO C.A.', 'PRIC00012345', 36.50, 36.50, 9);

CREATE TABLE SADEPO (
    CodUbic  VARCHAR(10) PRIMARY KEY,
    Descrip  VARCHAR(40),
    Inactivo SMALLINT NOT NULL DEFAULT (0)
);
INSERT INTO SADEPO VALUES ('01', 'PRINCIPAL', 0);
INSERT INTO SADEPO VALUES ('02', 'TIENDA', 0);

CREATE TABLE SAPROD (
    CodProd   VARCHAR(15) PRIMARY KEY,
    Descrip   VARCHAR(60),
    Marca     VARCHAR(30),
    Unidad    VARCHAR(10),
    Precio1   DECIMAL(18,2),
    Precio2   DECIMAL(18,2),
    Precio3   DECIMAL(18,2),
    Impuesto  DECIMAL(5,2),
    Existen   DECIMAL(18,2),
    CantEmpaq DECIMAL(18,2)
);
INSERT INTO SAPROD VALUES ('P001', 'ARROZ 1KG', 'MARY', 'UND', 73.00, 70.00, 65.00, 16.00, 30, 24);
INSERT INTO SAPROD VALUES ('P002', 'ACEITE 1L', 'DIANA', 'UND', 146.00, 140.00, 135.00, 0.00, 12, 12);
INSERT INTO SAPROD VALUES ('P003', 'HARINA 1KG', 'PAN', 'KG', 36.50, 35.00, 34.00, 16.00, 5, 10);

-- Stock per warehouse.
CREATE TABLE SAEXIS (
    CodProd VARCHAR(15),
    CodUbic VARCHAR(10),
    Existen DECIMAL(18,2),
    PRIMARY KEY (CodProd, CodUbic)
);
INSERT INTO SAEXIS VALUES ('P001', '01', 20);
INSERT INTO SAEXIS VALUES ('P001', '02', 10);
INSERT INTO SAEXIS VALUES ('P002', '01', 12);
INSERT INTO SAEXIS VALUES ('P003', '02', 5);
