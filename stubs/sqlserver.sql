-- Stand-in for the SQL Server built-ins that the code's SQL uses (PostgreSQL stands in for
-- SQL Server): isnull(a, b) and string concatenation with "+". Run once per database, before the
-- schema; running it again changes nothing.
CREATE OR REPLACE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE OR REPLACE FUNCTION sqlserver_concat(text, text) RETURNS text
  LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
DO $$ BEGIN
  CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = sqlserver_concat);
EXCEPTION WHEN duplicate_function THEN NULL;
END $$;
