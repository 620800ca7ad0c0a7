-- Made-up sample data for tests and tries; load it after the schema:
-- sqlite3 data.mdb < src/schema.sql && sqlite3 data.mdb < tests/data/sample.sql
INSERT INTO lastPURyear VALUES (2014);

-- PUR 2012-2014: the same uses each year, plus one more use of 103 in 2013.
CREATE TABLE pPUR2014 (chem_code INTEGER, site_code INTEGER, prodno INTEGER, county_cd TEXT, month1 INTEGER, totlbs DOUBLE, mtrs TEXT);
INSERT INTO pPUR2014 VALUES
 (101, 29143, 1001, '10', 4, 1200, 'M15S20E01'), (101, 29143, 1001, '54', 5, 800, 'M15S20E02'),
 (101, 29143, 1002, '10', 6, 1000, 'M15S20E01'), (102, 29143, 1003, '54', 4, 1500, 'M15S20E02'),
 (103, 2006, 1004, '10', 7, 600, 'M15S20E03'), (104, 29143, 1005, '10', 4, 300, 'M15S20E01'),
 (105, 29143, 1006, '54', 8, 150, 'M15S20E02'), (106, 29143, 1007, '10', 4, 60, 'M15S20E03'),
 (107, 29143, 1008, '10', 5, 900, 'M15S20E01'), (108, 29143, 1012, '10', 4, 5000, 'M15S20E01'),
 (109, 10, 1009, '10', 6, 800, 'M15S20E01'), (110, 29143, 1010, '54', 4, 30, 'M15S20E02'),
 (111, 40, 1011, '10', 4, 120, 'M15S20E03');
CREATE TABLE pPUR2013 AS SELECT * FROM pPUR2014;
INSERT INTO pPUR2013 VALUES (103, 2006, 1004, '54', 9, 300, 'M15S20E02');
CREATE TABLE pPUR2012 AS SELECT * FROM pPUR2014;

INSERT INTO lumping VALUES (107, 101);
INSERT INTO lumping_or VALUES (112, 102);
INSERT INTO screening VALUES (108);
INSERT INTO Chemical_local VALUES (101, 'ALPHAZINE'), (102, 'BETATHION'), (103, 'GAMMACARB'),
 (104, 'DELTAFOS'), (105, 'EPSILURON'), (106, 'ZETAMIDE'), (107, 'ALPHAZINE SALT'),
 (108, 'ETA OIL'), (109, 'THETRIN'), (110, 'IOTANIL'), (111, 'KAPPACLOR');

INSERT INTO PUR_PPDB_IDmap (CHEM_CODE, PPDBID, PPDBNAME, BMA, BMAflag, BMC, BMCflag, PPDBBEA, PPDBBEC, BMDWS, BMAH, BMCH) VALUES
 (101, 1, 'alphazine', 1.0, NULL, 0.2, NULL, -1, -1, 3.0, -1, -1),
 (102, 2, 'betathion', 0.01, '<', 0.005, '*', -1, -1, -1, -1, -1),
 (103, 3, 'gammacarb', 100, NULL, 40, NULL, -1, -1, -1, 20, 8),
 (104, 4, 'deltafos', -1, NULL, -1, NULL, 10, 2, -1, -1, -1),
 (105, 5, 'epsiluron', 0.5, NULL, -1, NULL, -1, -1, -1, -1, -1),
 (106, 6, 'zetamide', 5000, NULL, 900, NULL, -1, -1, -1, -1, -1),
 (109, 9, 'thetrin', 0.1, NULL, 0.05, NULL, -1, -1, -1, -1, -1),
 (110, 10, 'iotanil', -1, NULL, -1, NULL, -1, -1, -1, -1, -1),
 (111, 11, 'kappaclor', 2.0, NULL, 1.0, NULL, -1, -1, 0.5, -1, -1),
 (NULL, 9001, 'alphazine-desethyl', 0.5, NULL, -1, NULL, -1, -1, -1, -1, -1),
 (NULL, 9002, 'alphazine-hydroxy', 50, NULL, -1, NULL, -1, -1, -1, -1, -1),
 (NULL, 9003, 'tiny benchmark', 0.0000001, NULL, -1, NULL, -1, -1, -1, -1, -1),
 (NULL, 9004, 'huge benchmark', 200000, NULL, -1, NULL, -1, -1, -1, -1, -1);

-- Phase-2 screens: 101, 104 and 110 pass; 102 is water-applied; the others are screened out.
INSERT INTO PPDBsimple VALUES
 (101, 1, 'alphazine', 60, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2, 9001, 9002, NULL, NULL, NULL),
 (102, 2, 'betathion', 5, 0, 0, 0, 0, -1, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (103, 3, 'gammacarb', 20, -1, -1, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (104, 4, 'deltafos', 10, 0, 0, -1, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (105, 5, 'epsiluron', 30, 0, 0, 0, -1, 0, 0, 0, -1, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (106, 6, 'zetamide', 15, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (109, 9, 'thetrin', 8, 0, 0, -1, 0, 0, 0, -1, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (111, 11, 'kappaclor', 12, 0, 0, 0, 0, -1, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (NULL, 9001, 'alphazine-desethyl', 40, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL),
 (NULL, 9002, 'alphazine-hydroxy', 40, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, NULL, NULL);

INSERT INTO prod_apmd_lrsk2 VALUES (1001, 0, 0, 0), (1002, 0, -1, 0), (1003, -1, 0, 0), (1004, 0, 0, 0),
 (1005, 0, 0, 0), (1006, 0, 0, 0), (1007, 0, -1, 0), (1008, 0, 0, -1), (1009, 0, 0, 0), (1010, 0, 0, 0),
 (1011, 0, 0, 0), (1012, 0, 0, 0);
INSERT INTO prod_appl_method VALUES (1001, 'G'), (1003, 'W');

-- Monitoring in Fresno (county 10): 101 found in three of five samples, above 1 ug/L in two.
INSERT INTO SURFtmp VALUES (2014, 4, '10', '10_5', 101, 0), (2014, 5, '10', '10_5', 101, 0),
 (2013, 4, '10', '10_5', 101, 0.2), (2013, 6, '10', '10_7', 101, 1.5), (2012, 4, '10', '10_7', 101, 3),
 (2014, 4, '10', '10_7', 102, 0.004), (2014, 4, '54', '54_2', 102, 0.5), (2010, 4, '10', '10_5', 101, 9);

-- A HUC12 network of 4415 units in five basins of 883 (HUC4 1805 to 1809). Counting a basin's
-- units from 0, units at even places are tributaries that drain into the next unit, units at odd
-- places form the main stem (each drains into the unit two places on) and the last is the outlet.
WITH RECURSIVE n(node) AS (SELECT 1 UNION ALL SELECT node + 1 FROM n WHERE node < 4415)
INSERT INTO HUC12 (HUC, HUCNAME, FROM_NODE, TO_NODE, FLOWSEQ, AREAkm2, maxTravelHr, RUNOFFinch, RUNOFFaccinch, FLOW, FLOWACC)
SELECT printf('18%02d00%02d%04d', 5 + (node - 1) / 883, 1 + ((node - 1) % 883) / 60, node), 'Unit ' || node, node,
  CASE WHEN (node - 1) % 883 = 882 THEN 0
       WHEN (node - 1) % 883 % 2 = 0 OR (node - 1) % 883 = 881 THEN node + 1
       ELSE node + 2 END,
  node, 50 + (node % 7) * 10, 5 + node % 5, 2 + node % 3, 20, 1 + node % 4, 100
FROM n;
-- The predefined sites' units, in the second basin (1806), which starts at node 884.
UPDATE HUC12 SET HUC = '180600051509', HUCNAME = 'Middle Salt River' WHERE FROM_NODE = 1283;
UPDATE HUC12 SET HUC = '180600051505' WHERE FROM_NODE = 1083;
UPDATE HUC12 SET HUC = '180600051506' WHERE FROM_NODE = 1084;
UPDATE HUC12 SET HUC = '180600080503' WHERE FROM_NODE = 1483;
UPDATE HUC12 SET HUC = '180600020804' WHERE FROM_NODE = 984;
UPDATE HUC12 SET HUC = '180600020805' WHERE FROM_NODE = 986;
UPDATE HUC12 SET HUC = '180600150301' WHERE FROM_NODE = 1684;
UPDATE HUC12 SET HUC = '180600150103' WHERE FROM_NODE = 1685;
UPDATE HUC12 SET HUC = '180600060704' WHERE FROM_NODE = 1384;
UPDATE HUC12 SET TOHUC = (SELECT d.HUC FROM HUC12 d WHERE d.FROM_NODE = HUC12.TO_NODE),
 HUC8 = CAST(substr(HUC, 1, 8) AS INTEGER), TYPE = 2 - (FROM_NODE - 1) % 883 % 2,
 pAg8182 = 10 + FROM_NODE % 9 * 10, pUrban = 85 - FROM_NODE % 9 * 10;
INSERT INTO HUC8 (ID, HUC8, HUC8Name, HUC4, Ranktemp)
SELECT row_number() OVER (ORDER BY HUC8), HUC8, 'Watershed ' || HUC8, HUC8 / 10000, 0 FROM (SELECT DISTINCT HUC8 FROM HUC12);

-- Sections: E01 upstream of 180600051505 and 180600051509, E02 in 180600051509, E03 in another basin.
INSERT INTO SpatialData VALUES ('M15S20E01', 886), ('M15S20E02', 1283), ('M15S20E03', 500);
INSERT INTO SpatialData_Urban VALUES (10, 1000, 0.6), (10, 2000, 0.4);
INSERT INTO Catchments VALUES ('Orestimba Creek at River Road (11274538)', 'M15S20E01'),
 ('Orestimba Creek at River Road (11274538)', 'M15S20E03'), ('Alisal Slough @ Hartnell Rd (27_70)', 'M15S20E02');

-- PUR 2015 for Download: product 1001 is 25% of 101 and 10% of 105.
INSERT INTO PROD_CHEM VALUES (1001, 101, 25), (1001, 105, 10), (1003, 102, 50), (1009, 109, 100);
INSERT INTO PUR VALUES
 (2015, 1001, '10', '2015-04-15', 400, 'M', '15', 'S', '20', 'E', '01', 29143, 'A'),
 (2015, 1001, '10', '2015-04-20', 200, 'M', '15', 'S', '20', 'E', '01', 29143, 'A'),
 (2015, 1001, '10', '2015-05-03', 100, 'M', '15', 'S', '20', 'E', '01', 29143, 'A'),
 (2015, 1003, '54', '2015-05-02', 100, 'M', '15', 'S', '20', 'E', '02', 29143, 'A'),
 (2015, 1001, '10', '2015-06-01', 80, 'M', '15', 'S', '20', 'E', '01', 29143, 'U'),
 (2015, 1009, '10', '2015-06-03', 40, 'M', '15', 'S', '20', 'E', '03', 10, 'U'),
 (2015, 1003, '54', '2015-06-09', 0, 'M', '15', 'S', '20', 'E', '02', 29143, 'A'),
 (2014, 1003, '54', '2014-06-09', 70, 'M', '15', 'S', '20', 'E', '02', 29143, 'A');

-- A small network for Tools -> Update flow sequence: 11 and 12 drain into 13, 13 and 14 into 15,
-- 17 into 16; 15 and 16 are outlets.
CREATE TABLE HUC14 (HUC INTEGER, TOHUC INTEGER, FLOWSEQ INTEGER);
INSERT INTO HUC14 (HUC, TOHUC) VALUES (11, 13), (12, 13), (13, 15), (14, 15), (15, NULL), (16, NULL), (17, 16);
