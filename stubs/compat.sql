-- Stand-in for SQL Server: the T-SQL built-ins the code calls, for PostgreSQL 15 (schema tsql, searched before pg_catalog).
CREATE SCHEMA IF NOT EXISTS dbo;
CREATE SCHEMA IF NOT EXISTS tsql;
SET search_path = tsql, pg_catalog;

CREATE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql STABLE AS 'SELECT localtimestamp(3)';
CREATE FUNCTION year(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::integer';
CREATE FUNCTION month(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1)::integer';
CREATE FUNCTION day(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1)::integer';

-- DateDiff counts the unit boundaries crossed; DatePart(dw) numbers Sunday 1 (DATEFIRST 7).
CREATE FUNCTION datediff(unit text, d1 timestamp, d2 timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(unit)
    WHEN 'minute' THEN floor(extract(epoch FROM d2) / 60) - floor(extract(epoch FROM d1) / 60)
    WHEN 'mi' THEN floor(extract(epoch FROM d2) / 60) - floor(extract(epoch FROM d1) / 60)
    WHEN 'hour' THEN floor(extract(epoch FROM d2) / 3600) - floor(extract(epoch FROM d1) / 3600)
    WHEN 'second' THEN floor(extract(epoch FROM d2)) - floor(extract(epoch FROM d1))
    WHEN 'day' THEN d2::date - d1::date
    WHEN 'month' THEN (extract(year FROM d2) - extract(year FROM d1)) * 12 + extract(month FROM d2) - extract(month FROM d1)
    WHEN 'year' THEN extract(year FROM d2) - extract(year FROM d1) END::integer $$;
CREATE FUNCTION datepart(unit text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(unit) WHEN 'dw' THEN extract(dow FROM d) + 1 WHEN 'weekday' THEN extract(dow FROM d) + 1
    WHEN 'hh' THEN extract(hour FROM d) WHEN 'mi' THEN extract(minute FROM d) WHEN 'n' THEN extract(minute FROM d)
    ELSE floor(date_part(lower(unit), d)) END::integer $$;

-- Str(x[, length 10[, decimals 0]]): rounded, right-aligned, '*' when it does not fit.
CREATE FUNCTION str(numeric, integer DEFAULT 10, integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE WHEN length(round($1, $3)::text) > $2 THEN repeat('*', $2) ELSE lpad(round($1, $3)::text, $2) END $$;
CREATE FUNCTION str(double precision, integer DEFAULT 10, integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE
  AS 'SELECT tsql.str($1::numeric, $2, $3)';

-- Format(date, '.NET pattern') for the patterns the code uses (dd-MM-yyyy, HH:mm).
CREATE FUNCTION format(timestamp, text) RETURNS text LANGUAGE sql STABLE AS $$
  SELECT to_char($1, replace(replace(replace(replace(replace($2, 'yyyy', 'YYYY'), 'dd', 'DD'), 'HH', 'HH24'), 'mm', 'MI'), 'ss', 'SS')) $$;

-- Sum of integers stays an integer (PostgreSQL's sum(bigint) is numeric, which would turn x/60 into a fraction).
CREATE AGGREGATE sum(bigint) (SFUNC = int8pl, STYPE = bigint);

-- '+' joins text (a number beside text stays a number in T-SQL, and the code always joins Str(number)).
CREATE FUNCTION textcat(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1 OPERATOR(pg_catalog.||) $2';
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- Text compares and LIKE ignore case and trailing spaces, as under SQL Server's default collation.
CREATE FUNCTION ci(text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT pg_catalog.lower(pg_catalog.rtrim($1))';
CREATE FUNCTION ci_eq(text, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT tsql.ci($1) OPERATOR(pg_catalog.=) tsql.ci($2)';
CREATE FUNCTION ci_ne(text, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT tsql.ci($1) OPERATOR(pg_catalog.<>) tsql.ci($2)';
CREATE FUNCTION ci_like(text, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 OPERATOR(pg_catalog.~~*) $2';
CREATE FUNCTION ci_nlike(text, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 OPERATOR(pg_catalog.!~~*) $2';
CREATE OPERATOR = (LEFTARG = text, RIGHTARG = text, FUNCTION = ci_eq, COMMUTATOR = OPERATOR(tsql.=), NEGATOR = OPERATOR(tsql.<>), RESTRICT = eqsel, JOIN = eqjoinsel);
CREATE OPERATOR <> (LEFTARG = text, RIGHTARG = text, FUNCTION = ci_ne, COMMUTATOR = OPERATOR(tsql.<>), NEGATOR = OPERATOR(tsql.=), RESTRICT = neqsel, JOIN = neqjoinsel);
CREATE OPERATOR ~~ (LEFTARG = text, RIGHTARG = text, FUNCTION = ci_like, NEGATOR = OPERATOR(tsql.!~~));
CREATE OPERATOR !~~ (LEFTARG = text, RIGHTARG = text, FUNCTION = ci_nlike, NEGATOR = OPERATOR(tsql.~~));

RESET search_path;

-- bit columns (boolean here) compared with numbers as SQL Server does: the bit counts as 1 or 0.
CREATE FUNCTION bit_eq(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::integer = $2';
CREATE FUNCTION bit_ne(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::integer <> $2';
CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = bit_eq);
CREATE OPERATOR <> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = bit_ne);

-- Text compared with a number is converted to the number, as SQL Server does ('01' = 1).
CREATE FUNCTION text_int_eq(text, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::numeric = $2';
CREATE OPERATOR = (LEFTARG = text, RIGHTARG = integer, FUNCTION = text_int_eq);
