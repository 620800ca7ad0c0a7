-- The database schema: every table the program reads, with the columns it reads and writes.
-- Make the program's database with: sqlite3 data.mdb < src/schema.sql
-- Yes/No columns are BOOLEAN (stored -1/0), dates DATETIME, whole numbers INTEGER, measures DOUBLE.

-- The latest PUR year; the start fills the year boxes from it.
CREATE TABLE lastPURyear (YEAR1 INTEGER);
