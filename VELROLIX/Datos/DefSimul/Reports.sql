-- Report database template (DefSimul\Reports.mdb). A .mdb is one SQLite file: make Reports.mdb by running this
-- script into a new SQLite file, e.g. `sqlite3 Reports.mdb < Reports.sql` (or execute the whole text with
-- Mono.Data.Sqlite on a new file).
--
-- cReporting copies this file into the simulation folder, drops each table below and copies it again from the
-- simulation's Geo.mdb ("SELECT * INTO t IN 'Reports.mdb' FROM t"), so every table cReporting lists must exist here;
-- the copies bring all the geodatabase columns. The tables here hold only the columns the views read.
--
-- Each report that cReporting exports (DoCmd.OutputTo acOutputReport) lists the rows of the view of the same name.
-- (A table ReportSources (ReportName, RecordSource) could point a report at another table or view; none is needed.)

CREATE TABLE Arcos (
    OBJECTID INTEGER PRIMARY KEY,
    IDArc TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    nomRed TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    NINI TEXT COLLATE NOCASE,
    NFin TEXT COLLATE NOCASE,
    TUB_MATERIAL TEXT COLLATE NOCASE,
    DN DOUBLE,
    PN DOUBLE,
    Shape_Length DOUBLE,
    Length_3D DOUBLE,
    TUB_Coste DOUBLE,
    TUB_Q DOUBLE,
    TUB_Velocidad DOUBLE,
    TUB_PerContinuas DOUBLE,
    TUB_PerSingulares DOUBLE,
    TUB_Pertotales DOUBLE,
    TUB_PEstatica DOUBLE,
    TUB_PDinamica DOUBLE
);
CREATE TABLE Hidrantes (
    OBJECTID INTEGER PRIMARY KEY,
    RED TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    AGRUPACIO TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE
);
CREATE TABLE Meta (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE MetaGeneral (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Nodos (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Nodos_Red (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Parcelas (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Patrones_reg (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE TAB_GS (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Tab_NomFormulas (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Tab_Ramals (
    OBJECTID INTEGER PRIMARY KEY,
    Red TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    Ramal TEXT COLLATE NOCASE
);
CREATE TABLE Tab_TiposRed (OBJECTID INTEGER PRIMARY KEY);
CREATE TABLE Tab_Tuberias (
    OBJECTID INTEGER PRIMARY KEY,
    ORDEN INTEGER,
    Referencia TEXT COLLATE NOCASE,
    Material TEXT COLLATE NOCASE,
    DN DOUBLE,
    PN DOUBLE,
    Dint DOUBLE,
    Dext DOUBLE,
    Espesor DOUBLE,
    Rugosidad DOUBLE,
    Coste DOUBLE,
    PTrabajo DOUBLE,
    PMaxima DOUBLE,
    Utilisar SMALLINT
);
CREATE TABLE Tomas_Lin (
    OBJECTID INTEGER PRIMARY KEY,
    RED TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    EXPLOTACIO TEXT COLLATE NOCASE,
    idSiglaToma TEXT COLLATE NOCASE,
    Q_ls DOUBLE,
    DToma DOUBLE,
    PEstHid DOUBLE,
    PDinHid DOUBLE,
    PServToma DOUBLE
);

-- One row per network: arcs, length, cost, hydrants and outlets.
CREATE VIEW "REPORT GENERAL" AS
SELECT a.RED, a.nomRed AS NomRed, COUNT(*) AS NArcos,
       ROUND(SUM(a.Shape_Length), 2) AS Longitud_m, ROUND(SUM(a.Length_3D), 2) AS Longitud3D_m,
       ROUND(SUM(a.TUB_Coste), 2) AS Coste,
       (SELECT COUNT(*) FROM Hidrantes h WHERE h.RED = a.RED) AS NHidrantes,
       (SELECT COUNT(*) FROM Tomas_Lin t WHERE t.RED = a.RED) AS NTomas
FROM Arcos a
GROUP BY a.RED, a.nomRed
ORDER BY a.RED;

-- The data of each arc.
CREATE VIEW QInf_Datos_Arcos AS
SELECT RED, IDRamal, IDArc, NINI, NFin, TUB_MATERIAL, DN, PN,
       ROUND(Shape_Length, 2) AS Longitud_m, ROUND(Length_3D, 2) AS Longitud3D_m, ROUND(TUB_Coste, 2) AS Coste
FROM Arcos
ORDER BY RED, IDRamal, IDArc;

-- The pipe range of the project.
CREATE VIEW QInf_GamaTuberias AS
SELECT Referencia, Material, DN, PN, Dint, Dext, Espesor, Rugosidad, Coste, PTrabajo, PMaxima, Utilisar
FROM Tab_Tuberias
ORDER BY ORDEN, Material, DN, PN;

-- Each hydrant with its outlets.
CREATE VIEW QInf_Hidrantes_Tomas AS
SELECT h.RED, h.ID_HID, h.AGRUPACIO, h.IDNode, t.EXPLOTACIO, t.idSiglaToma, t.Q_ls, t.DToma,
       t.PEstHid, t.PDinHid, t.PServToma
FROM Hidrantes h LEFT JOIN Tomas_Lin t ON t.RED = h.RED AND t.ID_HID = h.ID_HID
ORDER BY h.RED, h.ID_HID, t.EXPLOTACIO;

-- The hydraulic results of each arc.
CREATE VIEW QInf_Resultados_Arcos AS
SELECT RED, IDRamal, IDArc, TUB_MATERIAL, DN, TUB_Q, TUB_Velocidad, TUB_PerContinuas, TUB_PerSingulares,
       TUB_Pertotales, TUB_PEstatica, TUB_PDinamica
FROM Arcos
ORDER BY RED, IDRamal, IDArc;

-- Length and cost of each pipe in each branch.
CREATE VIEW QINF_ResultadosRamalTuberias AS
SELECT a.RED, a.IDRamal, r.Ramal, a.TUB_MATERIAL, COUNT(*) AS NArcos,
       ROUND(SUM(a.Shape_Length), 2) AS Longitud_m, ROUND(SUM(a.TUB_Coste), 2) AS Coste
FROM Arcos a LEFT JOIN Tab_Ramals r ON r.Red = a.RED AND r.IDRamal = a.IDRamal
GROUP BY a.RED, a.IDRamal, r.Ramal, a.TUB_MATERIAL
ORDER BY a.RED, a.IDRamal, a.TUB_MATERIAL;

-- Length and cost of each pipe in the whole project.
CREATE VIEW QINF_ResultadoTotalTuberias AS
SELECT TUB_MATERIAL, COUNT(*) AS NArcos, ROUND(SUM(Shape_Length), 2) AS Longitud_m,
       ROUND(SUM(TUB_Coste), 2) AS Coste
FROM Arcos
GROUP BY TUB_MATERIAL
ORDER BY TUB_MATERIAL;
