-- Part of the Oracle client stand-in: the Oracle functions that the dialog's SQL uses and
-- PostgreSQL lacks, and DUAL with SYSDATE for the database clock.
CREATE OR REPLACE FUNCTION NVL(a anycompatible, b anycompatible) RETURNS anycompatible
    AS 'SELECT COALESCE(a, b)' LANGUAGE sql IMMUTABLE;
-- DECODE(x, s, r): r where x matches s (null matching null), else null.
CREATE OR REPLACE FUNCTION DECODE(x anycompatible, s anycompatible, r anycompatible) RETURNS anycompatible
    AS 'SELECT CASE WHEN x IS NOT DISTINCT FROM s THEN r END' LANGUAGE sql IMMUTABLE;
-- DECODE(x, s, r, d): r where x matches s, else d.
CREATE OR REPLACE FUNCTION DECODE(x anycompatible, s anycompatible, r anycompatible, d anycompatible) RETURNS anycompatible
    AS 'SELECT CASE WHEN x IS NOT DISTINCT FROM s THEN r ELSE d END' LANGUAGE sql IMMUTABLE;
-- TO_NUMBER(text): an empty or null string gives null.
CREATE OR REPLACE FUNCTION TO_NUMBER(t text) RETURNS numeric
    AS 'SELECT CAST(NULLIF(BTRIM(t), '''') AS numeric)' LANGUAGE sql IMMUTABLE;
CREATE OR REPLACE VIEW DUAL AS SELECT CAST('X' AS varchar(1)) AS DUMMY, LOCALTIMESTAMP(0) AS SYSDATE;
