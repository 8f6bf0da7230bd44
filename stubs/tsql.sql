-- Stand-in for SQL Server, which can't be had here: the T-SQL functions and operator that the
-- pages' SQL uses, made in PostgreSQL. Loaded before db/schema.sql.
CREATE FUNCTION isnull(numeric, numeric) RETURNS numeric AS 'SELECT COALESCE($1, $2)' LANGUAGE sql IMMUTABLE;
CREATE FUNCTION isnull(text, text) RETURNS text AS 'SELECT COALESCE($1, $2)' LANGUAGE sql IMMUTABLE;
-- STR: the number rounded, right-aligned in 10 characters.
CREATE FUNCTION str(numeric) RETURNS text AS 'SELECT lpad(round($1)::text, 10)' LANGUAGE sql IMMUTABLE;
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
