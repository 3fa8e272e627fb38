-- Stand-in for what the Oracle server gives the program's SQL: NVL, a one-argument TO_NUMBER,
-- and ALL_OBJECTS, whose ROWNUM counts the days of the sales period.
CREATE OR REPLACE FUNCTION NVL(anycompatible, anycompatible) RETURNS anycompatible
    LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE OR REPLACE FUNCTION TO_NUMBER(text) RETURNS numeric
    LANGUAGE sql IMMUTABLE AS 'SELECT $1::numeric';
CREATE OR REPLACE VIEW ALL_OBJECTS AS
    SELECT n::integer AS ROWNUM FROM generate_series(1, 10000) AS n;
