-- Empty project database of SyteRel (BcoVazioTk.OutLSDB), on SQLite for the Jet stand-in (stubs/Jet).
-- The build runs this through sqlite3 into Bcos/BcoVazioTk.OutLSDB beside the program.
-- Declared types are chosen so that Mono.Data.Sqlite reports the same .NET types the Jet
-- columns had: DOUBLE->Double, REAL->Single, INT->Int32, SMALLINT->Int16, TINYINT->Byte,
-- BOOLEAN->Boolean, VARCHAR/TEXT->String, INTEGER PRIMARY KEY->Int64 (GetInt32 still works).

-- ---------------------------------------------------------------- program tables
CREATE TABLE Tk_Gerais (                       -- exactly one row; read by BaseGis_MdRotinas.vb:1054-1092
  Versao             REAL     NOT NULL DEFAULT 1.23,   -- = VersaoBcoSyteRel (Comum_MdVariaveis.vb:15)
  ComLabel           BOOLEAN  NOT NULL DEFAULT 0,      -- GetBoolean
  IconSize           TINYINT  NOT NULL DEFAULT 0,      -- GetByte; 0..10 (frmTamIco NumericUpDown)
  LastNumPto         INT      NOT NULL DEFAULT 0,
  TemResulAloca      BOOLEAN  NOT NULL DEFAULT 0,
  TemResulQual       BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcColi      BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcFosf      BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcDBO       BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcOD        BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcTDS       BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcAlgas     BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcNitro     BOOLEAN  NOT NULL DEFAULT 0,
  Qual_CalcVeloc     BOOLEAN  NOT NULL DEFAULT 0,
  Qual_ConcColi      REAL     NOT NULL DEFAULT 0,
  Qual_ConcFosf      REAL     NOT NULL DEFAULT 0,
  Qual_ConcDBO       REAL     NOT NULL DEFAULT 0,
  Qual_ConcOD        REAL     NOT NULL DEFAULT 0,
  Qual_ConcTDS       REAL     NOT NULL DEFAULT 0,
  Qual_ConcAlgas     REAL     NOT NULL DEFAULT 0,
  Qual_ConcNitro     REAL     NOT NULL DEFAULT 0,
  Qual_ConcAmonia    REAL     NOT NULL DEFAULT 0,
  Qual_ConcNitri     REAL     NOT NULL DEFAULT 0,
  Qual_ConcNitra     REAL     NOT NULL DEFAULT 0,
  Qual_ConcTemp      REAL     NOT NULL DEFAULT 0,
  DE_AutoPopSize     BOOLEAN  NOT NULL DEFAULT 1,
  DE_MaxGen          INT      NOT NULL DEFAULT 15000,
  DE_CR              REAL     NOT NULL DEFAULT 0.9,
  DE_F               REAL     NOT NULL DEFAULT 0.6,
  DE_PopSize         INT      NOT NULL DEFAULT 100,
  DE_Strategy        INT      NOT NULL DEFAULT 3,       -- must be 1..10 (frmDefGerais.vb:159)
  FlagUsaOFK         BOOLEAN  NOT NULL DEFAULT 1,
  DE_RestricoesLinks BOOLEAN  NOT NULL DEFAULT 1
);
INSERT INTO Tk_Gerais DEFAULT VALUES;          -- defaults = t_Gerais field defaults (Comum_MdVariaveis.vb:113-157)

CREATE TABLE Nome_Layer (                      -- registry of user layers (Grp_Usu*, Ar_Lmt*, imported); empty
  Nome_Table  VARCHAR(64) COLLATE NOCASE NOT NULL PRIMARY KEY,  -- duplicate -> error (BaseGis_MdRotinas.vb:902-906)
  Nome_Feicao VARCHAR(64) COLLATE NOCASE NOT NULL UNIQUE        -- Hashtable key (BaseGis_MdRotinas.vb:559)
);

CREATE TABLE Aloca_ResulRes (Res INT NOT NULL, VolIni DOUBLE, VolFim DOUBLE, VolMeta DOUBLE, VolVert DOUBLE,
  VazNat DOUBLE, VazAflu DOUBLE, TransfDe DOUBLE, Evap DOUBLE, VazEflu DOUBLE, Custo DOUBLE, Qreg DOUBLE);
CREATE TABLE Aloca_ResulDem (Dem INT NOT NULL, Demanda DOUBLE, Deficit DOUBLE, VazNat DOUBLE, VazAflu DOUBLE,
  TransfDe DOUBLE, TransfPara DOUBLE, VazEflu DOUBLE, Custo DOUBLE);
CREATE TABLE Aloca_ResulPas (Pas INT NOT NULL, VazNat DOUBLE, VazAflu DOUBLE, TransfDe DOUBLE, VazEflu DOUBLE);
CREATE TABLE Aloca_ResulLnk (Lnk INT NOT NULL, VazMin DOUBLE, VazMax DOUBLE, VazOtima DOUBLE, VazPerda DOUBLE,
  Custo DOUBLE, Qref DOUBLE, Qrestr DOUBLE);

CREATE TABLE Qual_ResulPto (NumPto INT NOT NULL, Lanc REAL, ConcColi REAL, ConcFosf REAL, ConcDBO REAL,
  ConcOD REAL, ConcTDS REAL, ConcAlgas REAL, ConcNitro REAL, ConcAmonia REAL, ConcNitri REAL, ConcNitra REAL,
  ConcTemp REAL);
CREATE TABLE Qual_ResulLnk (NumLnk INT NOT NULL,
  ConcColiIni REAL, ConcColiFim REAL, ConcFosfIni REAL, ConcFosfFim REAL, ConcDBOIni REAL, ConcDBOFim REAL,
  ConcODIni REAL, ConcODFim REAL, ConcODOS REAL, ConcTDSIni REAL, ConcTDSFim REAL,
  ConcAlgasIni REAL, ConcAlgasFim REAL, ConcNitroIni REAL, ConcNitroFim REAL,
  ConcAmoniaIni REAL, ConcAmoniaFim REAL, ConcNitriIni REAL, ConcNitriFim REAL,
  ConcNitraIni REAL, ConcNitraFim REAL, ConcTempIni REAL, ConcTempFim REAL, V REAL, H REAL);

CREATE TABLE Qual_Classes (                    -- read-only reference data; the code never writes it
  Classe SMALLINT NOT NULL PRIMARY KEY CHECK (Classe BETWEEN 0 AND 4),
  ConcColi REAL NOT NULL DEFAULT 0, ConcFosf REAL NOT NULL DEFAULT 0, ConcDBO REAL NOT NULL DEFAULT 0,
  ConcOD REAL NOT NULL DEFAULT 0, ConcTDS REAL NOT NULL DEFAULT 0, ConcAlgas REAL NOT NULL DEFAULT 0,
  ConcNitro REAL NOT NULL DEFAULT 0, ConcAmonia REAL NOT NULL DEFAULT 0, ConcNitri REAL NOT NULL DEFAULT 0,
  ConcNitra REAL NOT NULL DEFAULT 0, ConcTemp REAL NOT NULL DEFAULT 0);
-- Class 0 (Especial) has no row: it takes the natural values of Tk_Gerais (frmResulRio.vb:38-55).
-- Classes 1..4: limits for fresh water of CONAMA Resolution 357/2005 (arts. 14-17), lotic
-- environment; 0 = no limit (frmResulRio.vb:219-221); OD is a minimum; algae as chlorophyll-a.
-- (Classe, Coli N/100ml, Fosf, DBO, OD, TDS, Algas mgChla/l, Nitro, Amonia, Nitri, Nitra mg/l, Temp)
INSERT INTO Qual_Classes VALUES (1,  200, 0.10,  3, 6, 500, 0.010, 0,  3.7, 1.0, 10.0, 0);
INSERT INTO Qual_Classes VALUES (2, 1000, 0.10,  5, 5, 500, 0.030, 0,  3.7, 1.0, 10.0, 0);
INSERT INTO Qual_Classes VALUES (3, 4000, 0.15, 10, 4, 500, 0.060, 0, 13.3, 1.0, 10.0, 0);
INSERT INTO Qual_Classes VALUES (4,    0, 0,     0, 2,   0, 0,     0,  0,   0,    0,   0);

-- ---------------------------------------------------------------- GIS (TatukGIS native SQL layer layout)
CREATE TABLE ttkGISLayerSQL (
  NAME      VARCHAR(64) COLLATE NOCASE NOT NULL,
  XMIN      DOUBLE, XMAX DOUBLE, YMIN DOUBLE, YMAX DOUBLE,
  SHAPETYPE SMALLINT
);
CREATE UNIQUE INDEX ttkGISLayerSQL_IDX_NAME ON ttkGISLayerSQL (NAME);
-- SHAPETYPE = TatukGIS TGIS_ShapeType ordinal (Point 2, Arc 4 - inferred); extents are rewritten
-- from the viewer on every open (BaseGis_MdRotinas.vb:38-44 via frmPrincipal.MapaMouseUp.vb:378).
INSERT INTO ttkGISLayerSQL VALUES ('Tk_No',   0, 0, 0, 0, 2);
INSERT INTO ttkGISLayerSQL VALUES ('Tk_Res',  0, 0, 0, 0, 2);
INSERT INTO ttkGISLayerSQL VALUES ('Tk_Dem',  0, 0, 0, 0, 2);
INSERT INTO ttkGISLayerSQL VALUES ('Tk_Link', 0, 0, 0, 0, 4);

CREATE TABLE Tk_No_GEO   (UID INTEGER NOT NULL PRIMARY KEY, XMIN DOUBLE NOT NULL, XMAX DOUBLE NOT NULL,
  YMIN DOUBLE NOT NULL, YMAX DOUBLE NOT NULL, SHAPETYPE SMALLINT, GEOMETRY BLOB);
CREATE TABLE Tk_Res_GEO  (UID INTEGER NOT NULL PRIMARY KEY, XMIN DOUBLE NOT NULL, XMAX DOUBLE NOT NULL,
  YMIN DOUBLE NOT NULL, YMAX DOUBLE NOT NULL, SHAPETYPE SMALLINT, GEOMETRY BLOB);
CREATE TABLE Tk_Dem_GEO  (UID INTEGER NOT NULL PRIMARY KEY, XMIN DOUBLE NOT NULL, XMAX DOUBLE NOT NULL,
  YMIN DOUBLE NOT NULL, YMAX DOUBLE NOT NULL, SHAPETYPE SMALLINT, GEOMETRY BLOB);
CREATE TABLE Tk_Link_GEO (UID INTEGER NOT NULL PRIMARY KEY, XMIN DOUBLE NOT NULL, XMAX DOUBLE NOT NULL,
  YMIN DOUBLE NOT NULL, YMAX DOUBLE NOT NULL, SHAPETYPE SMALLINT, GEOMETRY BLOB);

-- _FEA: UID must be column 0 (SELECT * consumers use column 0 as shape UID:
-- frmConsultas.vb:622-624/704, frmGrupos.vb:237).
CREATE TABLE Tk_No_FEA (                       -- layer Acqua_No, Tipo = 1 (node)
  UID INTEGER NOT NULL PRIMARY KEY,
  Nome VARCHAR(50) COLLATE NOCASE, NumPonto INT, Coord_X DOUBLE, Coord_Y DOUBLE, Tipo SMALLINT,
  Qnat DOUBLE DEFAULT 0, Lanc REAL DEFAULT 0,
  Qual_ConcColi REAL DEFAULT 0, Qual_ConcFosf REAL DEFAULT 0, Qual_ConcDBO REAL DEFAULT 0,
  Qual_ConcOD REAL DEFAULT 0, Qual_ConcTDS REAL DEFAULT 0, Qual_ConcAlgas REAL DEFAULT 0,
  Qual_ConcNitro REAL DEFAULT 0, Qual_ConcAmonia REAL DEFAULT 0, Qual_ConcNitri REAL DEFAULT 0,
  Qual_ConcNitra REAL DEFAULT 0, Qual_ConcTemp REAL DEFAULT 0,
  Qual_TratColi REAL DEFAULT 0, Qual_TratFosf REAL DEFAULT 0, Qual_TratDBO REAL DEFAULT 0,
  Qual_TratNitro REAL DEFAULT 0, Qual_CoefAeracao REAL DEFAULT 0);

CREATE TABLE Tk_Res_FEA (                      -- layer Acqua_Res, Tipo = 2 (reservoir)
  UID INTEGER NOT NULL PRIMARY KEY,
  Nome VARCHAR(50) COLLATE NOCASE, NumPonto INT, Coord_X DOUBLE, Coord_Y DOUBLE, Tipo SMALLINT,
  Qreg DOUBLE DEFAULT 0, QnatRef DOUBLE DEFAULT 0, Qnat DOUBLE DEFAULT 0,
  Qual_ConcColi REAL DEFAULT 0, Qual_ConcFosf REAL DEFAULT 0, Qual_ConcDBO REAL DEFAULT 0,
  Qual_ConcOD REAL DEFAULT 0, Qual_ConcTDS REAL DEFAULT 0, Qual_ConcAlgas REAL DEFAULT 0,
  Qual_ConcNitro REAL DEFAULT 0, Qual_ConcAmonia REAL DEFAULT 0, Qual_ConcNitri REAL DEFAULT 0,
  Qual_ConcNitra REAL DEFAULT 0, Qual_ConcTemp REAL DEFAULT 0,
  Qual_CoefAeracao REAL DEFAULT 0, Volume REAL DEFAULT 0);

CREATE TABLE Tk_Dem_FEA (                      -- layer Acqua_Dem, Tipo = 3 (demand)
  UID INTEGER NOT NULL PRIMARY KEY,
  Nome VARCHAR(50) COLLATE NOCASE, NumPonto INT, Coord_X DOUBLE, Coord_Y DOUBLE, Tipo SMALLINT,
  Dem DOUBLE DEFAULT 0, DemPrior SMALLINT DEFAULT 1, Qnat DOUBLE DEFAULT 0, Lanc REAL DEFAULT 0,
  PtoLanc SMALLINT DEFAULT 0, Falha REAL DEFAULT 0,
  Qual_ConcColi REAL DEFAULT 0, Qual_ConcFosf REAL DEFAULT 0, Qual_ConcDBO REAL DEFAULT 0,
  Qual_ConcOD REAL DEFAULT 0, Qual_ConcTDS REAL DEFAULT 0, Qual_ConcAlgas REAL DEFAULT 0,
  Qual_ConcNitro REAL DEFAULT 0, Qual_ConcAmonia REAL DEFAULT 0, Qual_ConcNitri REAL DEFAULT 0,
  Qual_ConcNitra REAL DEFAULT 0, Qual_ConcTemp REAL DEFAULT 0,
  Qual_TratColi REAL DEFAULT 0, Qual_TratFosf REAL DEFAULT 0, Qual_TratDBO REAL DEFAULT 0,
  Qual_TratNitro REAL DEFAULT 0);

CREATE TABLE Tk_Link_FEA (                     -- layer Acq_Link (arcs)
  UID INTEGER NOT NULL PRIMARY KEY,
  Nome VARCHAR(50) COLLATE NOCASE, NoIni INT, NoFim INT, TipoNoIni SMALLINT, TipoNoFim SMALLINT,
  UidNoIni INT, UidNoFim INT, ComprGeo DOUBLE DEFAULT 0, ComprCalc DOUBLE DEFAULT 0,
  Qref DOUBLE DEFAULT 0, Qrestr DOUBLE DEFAULT 0, Falha REAL DEFAULT 0,
  Qual_Base REAL DEFAULT 0, Qual_Decliv REAL DEFAULT 0, Qual_Manning REAL DEFAULT 0.03,
  Qual_Classe SMALLINT DEFAULT 2, Qual_Altitude REAL DEFAULT 0, Qual_T1 REAL DEFAULT 0, Qual_T2 REAL DEFAULT 0,
  Qual_CoefColi REAL DEFAULT 0.5, Qual_CoefFosf REAL DEFAULT 0.5, Qual_CoefKd REAL DEFAULT 0.5,
  Qual_CoefKs REAL DEFAULT 0.5, Qual_FormulaK2 SMALLINT DEFAULT 4, Qual_CoefK2 REAL DEFAULT 0.5,
  Qual_CoefSOD REAL DEFAULT 0, Qual_Gmax REAL DEFAULT 2.5, Qual_Kra REAL DEFAULT 0.05, Qual_Va REAL DEFAULT 0.3,
  Qual_RoA REAL DEFAULT 1.6, Qual_RoRA REAL DEFAULT 2, Qual_N REAL DEFAULT 0, Qual_P REAL DEFAULT 0.013,
  Qual_FatorF REAL DEFAULT 0.4, Qual_SD REAL DEFAULT 1.34, Qual_Ia REAL DEFAULT 400, Qual_Il REAL DEFAULT 400,
  Qual_CoefNitrogenio REAL DEFAULT 0.5, Qual_CoefAmonia REAL DEFAULT 0.48, Qual_CoefNitrito REAL DEFAULT 0.46,
  Qual_Fnit REAL DEFAULT 0.6, Qual_Ksn REAL DEFAULT 0.155, Qual_Ksp REAL DEFAULT 0.0255,
  Qual_Veloc REAL DEFAULT 0);
