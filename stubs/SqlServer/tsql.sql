-- SQL Server stand-in: the T-SQL functions and operators that the program's SQL uses, on PostgreSQL 15.
-- The forms PostgreSQL can't parse (WITH (UPDLOCK), CONVERT) are rewritten by TSql.vb beside this file.
CREATE OR REPLACE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible
    LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE OR REPLACE FUNCTION tsql_concat(text, text) RETURNS text
    LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
DO $$ BEGIN
    CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql_concat);
EXCEPTION WHEN duplicate_function THEN NULL;
END $$;
-- ISNULL(int, '') is the int 0 in T-SQL ('' converts to 0)
CREATE OR REPLACE FUNCTION isnull(integer, text) RETURNS integer
    LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, nullif(trim($2), '''')::integer, 0)';
