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
-- CONVERT(VARCHAR, <日時の文字列>, 111) (TSql.vb が to_char にする) のため、文字列の日時も to_char できるようにする
CREATE OR REPLACE FUNCTION to_char(text, text) RETURNS text
    LANGUAGE sql IMMUTABLE AS 'SELECT CASE WHEN trim($1) = '''' THEN '''' ELSE to_char($1::timestamp, $2) END';
-- The legacy catalog views sysobjects (user tables: xtype 'U') and syscolumns, names in upper case as the program spells them.
CREATE OR REPLACE VIEW sysobjects AS
    SELECT c.oid::integer AS id, upper(c.relname) AS name, 'U'::text AS xtype
    FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace WHERE c.relkind = 'r' AND n.nspname = current_schema();
CREATE OR REPLACE VIEW syscolumns AS
    SELECT a.attrelid::integer AS id, upper(a.attname) AS name FROM pg_attribute a WHERE a.attnum > 0 AND NOT a.attisdropped;
-- ISNULL(integer column, '') as SQL Server runs it: the result keeps the column's type, '' converts to 0.
CREATE OR REPLACE FUNCTION isnull(integer, text) RETURNS integer
    LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, cast(coalesce(nullif($2, ''''), ''0'') AS integer))';
