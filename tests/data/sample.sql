-- Made-up sample data for tests and tries; load it after the schema:
-- sqlite3 data.mdb < src/schema.sql && sqlite3 data.mdb < tests/data/sample.sql
INSERT INTO lastPURyear VALUES (2014);
