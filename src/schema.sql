-- The database schema: every table the program reads, with the columns it reads and writes.
-- Make the program's database with: sqlite3 data.mdb < src/schema.sql
-- Yes/No columns are BOOLEAN (stored -1/0), dates DATETIME, whole numbers INTEGER, measures DOUBLE.

-- The latest PUR year; the start fills the year boxes from it.
CREATE TABLE lastPURyear (YEAR1 INTEGER);

-- PUR data by year, one table a year named pPURyyyy (pPUR2014, ...), made by Download or Import:
--   chem_code INTEGER, site_code INTEGER, prodno INTEGER, county_cd TEXT, month1 INTEGER,
--   totlbs DOUBLE (pounds of active ingredient), mtrs TEXT (meridian, township, range, section).

-- Chemical codes reported under another code (CHEM_CODE becomes CHEM_CODE2).
CREATE TABLE lumping (CHEM_CODE INTEGER, CHEM_CODE2 INTEGER);
CREATE TABLE lumping_or (CHEM_CODE INTEGER, CHEM_CODE2 INTEGER);
-- Chemicals left out of the ranking unless the screening list is bypassed.
CREATE TABLE screening (CHEM_CODE INTEGER);
-- Chemical names by PUR chemical code.
CREATE TABLE Chemical_local (CHEM_CODE INTEGER, CHEMNAME TEXT);

-- Toxicity benchmarks (ug/L; -1 or empty when missing) by PUR chemical code, or by PPDBID for a
-- degradate; the run writes the working columns from toxTemp on.
CREATE TABLE PUR_PPDB_IDmap (
    CHEM_CODE INTEGER, PPDBID INTEGER, PPDBNAME TEXT, notes TEXT,
    BMA DOUBLE, BMAflag TEXT, BMC DOUBLE, BMCflag TEXT, PPDBBEA DOUBLE, PPDBBEC DOUBLE,
    BMDWS DOUBLE, BMAH DOUBLE, BMCH DOUBLE, MONISTATE INTEGER,
    toxTemp DOUBLE, rankTemp INTEGER, flagTemp TEXT, APMD_WATR BOOLEAN, APMD_LRSK BOOLEAN,
    Phase2 BOOLEAN, Degradate BOOLEAN, DFlocal TEXT, BElocal TEXT);

-- Chemical properties (PPDB): half-life in water (days), the Phase-2 screens, and degradates
-- (MetN of them, PPDBIDs in MetID1..MetID5).
CREATE TABLE PPDBsimple (
    CHEM_CODE INTEGER, PPDBID INTEGER, PPDBNAME TEXT, HLWD DOUBLE,
    RUNF_SOLB BOOLEAN, RUNF_SEDT BOOLEAN, MOBL_SOLB BOOLEAN, LOW_KOW BOOLEAN,
    VOLT_SOIL BOOLEAN, VOLT_WATR BOOLEAN, PERS_SOLB BOOLEAN, PERS_SEDT BOOLEAN,
    QuickDeg BOOLEAN, MetN INTEGER, MetID1 INTEGER, MetID2 INTEGER, MetID3 INTEGER,
    MetID4 INTEGER, MetID5 INTEGER);

-- Products: applied to water, low-risk use sites, low-risk application methods.
CREATE TABLE prod_apmd_lrsk2 (PRODNO INTEGER, WATERAPP BOOLEAN, SITE_LRSK BOOLEAN, APMD_LRSK BOOLEAN);
CREATE TABLE prod_appl_method (PRODNO INTEGER, applmeth_cd TEXT);

-- Surface-water monitoring results for the site-specific analysis.
CREATE TABLE SURFtmp (year1 INTEGER, month1 INTEGER, COUNTY_CD TEXT, SITE_CODE TEXT, CHEM_CODE INTEGER, CONC_PPB DOUBLE);

-- The HUC12 network: each unit drains from FROM_NODE to TO_NODE (0 at an outlet); FLOWSEQ numbers
-- the units so that every unit comes after all units that drain into it, and the units upstream
-- of a unit come right before it. Areas in km2, travel times in hours, runoff in inches; FLOW and
-- FLOWACC are read instead of runoff in the sub-HUC12 database. For the AOI/POI tool: the unit's
-- HUC8, TYPE 1 on a main stem, agricultural and urban land (percent of the area), and the ranks
-- and irrelevant POIs it writes.
CREATE TABLE HUC12 (
    HUC TEXT, HUCNAME TEXT, FROM_NODE INTEGER, TO_NODE INTEGER, FLOWSEQ INTEGER, TOHUC TEXT,
    AREAkm2 DOUBLE, maxTravelHr DOUBLE, RUNOFFinch DOUBLE, RUNOFFaccinch DOUBLE,
    FLOW DOUBLE, FLOWACC DOUBLE,
    HUC8 INTEGER, TYPE INTEGER, pAg8182 DOUBLE, pUrban DOUBLE,
    Ranktemp INTEGER, RankAcctemp INTEGER, CHEMCODE_IRR TEXT);
-- The unit each PLSS section (MTRS) lies in, and the share of each county's population in a unit.
CREATE TABLE SpatialData (MTRS TEXT, FROM_NODE INTEGER);
CREATE TABLE SpatialData_Urban (county_cd INTEGER, FROM_NODE INTEGER, POPPCT DOUBLE);
-- Predefined customized watersheds (the sites of the catchment list) by their sections, and the
-- sections of the watershed in use.
CREATE TABLE Catchments (Site TEXT, MTRS TEXT);
CREATE TABLE fig_section (MTRS TEXT);

-- Pesticide use reports and product ingredients (percent), as the PUR server's tables: Download
-- builds pPURyyyy from them.
CREATE TABLE PUR (year INTEGER, prodno INTEGER, county_cd TEXT, applic_dt DATETIME, lbs_prd_used DOUBLE,
    base_ln_mer TEXT, township TEXT, tship_dir TEXT, range TEXT, range_dir TEXT, section TEXT,
    site_code INTEGER, unit_treated TEXT);
CREATE TABLE PROD_CHEM (prodno INTEGER, chem_code INTEGER, prodchem_pct DOUBLE);
-- The HUC8s, numbered (ID) in the order of their codes; the AOI/POI tool ranks them in Ranktemp.
CREATE TABLE HUC8 (ID INTEGER, HUC8 INTEGER, HUC8Name TEXT, HUC4 INTEGER, Ranktemp INTEGER);
