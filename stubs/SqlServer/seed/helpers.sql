-- Stand-in for Microsoft SQL Server for this project's tests and runs: PostgreSQL helpers every
-- stand-in database gets (run with psql): schemas, the table of name spellings, SQL Server's
-- functions and implicit conversions, sys views, and the host's helper cdn.split.
CREATE SCHEMA IF NOT EXISTS dbo;
CREATE SCHEMA IF NOT EXISTS cdn;
CREATE SCHEMA IF NOT EXISTS sys;
-- spelling of each table, column and function name as its definition wrote it (PostgreSQL folds to lower case)
CREATE TABLE IF NOT EXISTS public.tds_names(name text PRIMARY KEY, spelling text NOT NULL);

CREATE OR REPLACE FUNCTION public.tds_unit(u text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE lower(u) WHEN 'yy' THEN 'year' WHEN 'yyyy' THEN 'year' WHEN 'qq' THEN 'quarter' WHEN 'q' THEN 'quarter'
    WHEN 'mm' THEN 'month' WHEN 'm' THEN 'month' WHEN 'dd' THEN 'day' WHEN 'd' THEN 'day' WHEN 'dy' THEN 'doy' WHEN 'y' THEN 'doy'
    WHEN 'dayofyear' THEN 'doy' WHEN 'wk' THEN 'week' WHEN 'ww' THEN 'week' WHEN 'dw' THEN 'dow' WHEN 'weekday' THEN 'dow'
    WHEN 'hh' THEN 'hour' WHEN 'mi' THEN 'minute' WHEN 'n' THEN 'minute' WHEN 'ss' THEN 'second' WHEN 's' THEN 'second'
    WHEN 'ms' THEN 'millisecond' ELSE lower(u) END $$;
CREATE OR REPLACE FUNCTION public.tds_dateadd(u text, n double precision, d timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
  SELECT d + trunc(n) * (CASE tds_unit(u) WHEN 'quarter' THEN interval '3 months' WHEN 'doy' THEN interval '1 day' WHEN 'dow' THEN interval '1 day'
    ELSE ('1 ' || tds_unit(u))::interval END) $$;
CREATE OR REPLACE FUNCTION public.tds_datediff(u text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE tds_unit(u)
    WHEN 'year' THEN date_part('year', b)::int - date_part('year', a)::int
    WHEN 'quarter' THEN (date_part('year', b) * 4 + date_part('quarter', b) - date_part('year', a) * 4 - date_part('quarter', a))::int
    WHEN 'month' THEN (date_part('year', b) * 12 + date_part('month', b) - date_part('year', a) * 12 - date_part('month', a))::int
    WHEN 'week' THEN ((b::date - date_part('dow', b)::int) - (a::date - date_part('dow', a)::int)) / 7
    WHEN 'day' THEN b::date - a::date WHEN 'doy' THEN b::date - a::date
    ELSE ((date_part('epoch', date_trunc(tds_unit(u), b)) - date_part('epoch', date_trunc(tds_unit(u), a)))
      / CASE tds_unit(u) WHEN 'hour' THEN 3600 WHEN 'minute' THEN 60 WHEN 'second' THEN 1 ELSE 0.001 END)::int END $$;
CREATE OR REPLACE FUNCTION public.tds_datepart(u text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE tds_unit(u) WHEN 'dow' THEN date_part('dow', d)::int + 1 WHEN 'millisecond' THEN date_part('milliseconds', d)::int % 1000
    ELSE date_part(tds_unit(u), d)::int END $$;
CREATE OR REPLACE FUNCTION public.tds_year(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT date_part('year', d)::int $$;
CREATE OR REPLACE FUNCTION public.tds_month(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT date_part('month', d)::int $$;
CREATE OR REPLACE FUNCTION public.tds_day(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT date_part('day', d)::int $$;

-- CONVERT(DATETIME, text, style) and CONVERT(nvarchar, value, style)
CREATE OR REPLACE FUNCTION public.tds_todatetime(v text, style int) RETURNS timestamp LANGUAGE sql STABLE AS $$
  SELECT CASE WHEN v IS NULL THEN NULL
    WHEN style IN (1, 101) THEN to_date(v, 'MM/DD/YYYY')::timestamp
    WHEN style IN (3, 103) THEN to_date(v, 'DD/MM/YYYY')::timestamp
    WHEN style IN (4, 104) THEN to_date(v, 'DD.MM.YYYY')::timestamp
    WHEN style IN (5, 105) THEN to_date(v, 'DD-MM-YYYY')::timestamp
    WHEN style = 112 THEN to_date(v, 'YYYYMMDD')::timestamp
    ELSE regexp_replace(btrim(v), '^(\d{4})[./](\d{1,2})[./](\d{1,2})', '\1-\2-\3')::timestamp END $$;
CREATE OR REPLACE FUNCTION public.tds_todatetime(v timestamp, style int) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$ SELECT v $$;
CREATE OR REPLACE FUNCTION public.tds_todatetime(v date, style int) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$ SELECT v::timestamp $$;
CREATE OR REPLACE FUNCTION public.tds_tochar(v timestamp, style int) RETURNS text LANGUAGE sql IMMUTABLE AS $$
  SELECT to_char(v, coalesce((SELECT f FROM (VALUES (102, 'YYYY.MM.DD'), (120, 'YYYY-MM-DD HH24:MI:SS'), (20, 'YYYY-MM-DD HH24:MI:SS'),
    (121, 'YYYY-MM-DD HH24:MI:SS.MS'), (23, 'YYYY-MM-DD'), (112, 'YYYYMMDD'), (104, 'DD.MM.YYYY'), (103, 'DD/MM/YYYY'), (101, 'MM/DD/YYYY'),
    (105, 'DD-MM-YYYY'), (108, 'HH24:MI:SS'), (126, 'YYYY-MM-DD"T"HH24:MI:SS.MS')) AS x(s, f) WHERE s = style), 'Mon DD YYYY HH12:MIAM')) $$;
CREATE OR REPLACE FUNCTION public.tds_tochar(v date, style int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tds_tochar(v::timestamp, style) $$;
CREATE OR REPLACE FUNCTION public.tds_tochar(v numeric, style int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION public.tds_tochar(v double precision, style int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION public.tds_tochar(v text, style int) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v $$;

-- string functions
CREATE OR REPLACE FUNCTION public.tds_len(v text) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(rtrim(v, ' ')) $$;
CREATE OR REPLACE FUNCTION public.tds_charindex(s text, v text, st int DEFAULT 1) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
  SELECT CASE WHEN p = 0 THEN 0 ELSE p + greatest(st, 1) - 1 END FROM strpos(lower(substr(v, greatest(st, 1))), lower(s)) AS p $$;
CREATE OR REPLACE FUNCTION public.round(v double precision, n int) RETURNS double precision LANGUAGE sql IMMUTABLE AS $$ SELECT round(v::numeric, n)::double precision $$;

-- after an INSERT with explicit identity values the sequence follows the largest one
CREATE OR REPLACE FUNCTION public.tds_sync_identity(t regclass, c text) RETURNS bigint LANGUAGE plpgsql AS $$
DECLARE m bigint;
BEGIN
  EXECUTE format('SELECT max(%I) FROM %s', c, t) INTO m;
  IF m IS NOT NULL THEN PERFORM setval(pg_get_serial_sequence(t::text, c), m); END IF;
  RETURN m;
END $$;

-- SQL Server's implicit conversions: text + text, datetime + days, numbers compared with text, bit compared with numbers
CREATE OR REPLACE FUNCTION public.tds_textcat(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT a || b $$;
CREATE OR REPLACE FUNCTION public.tds_addays(a timestamp, b double precision) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$ SELECT a + b * interval '1 day' $$;
CREATE OR REPLACE FUNCTION public.tds_subdays(a timestamp, b double precision) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$ SELECT a - b * interval '1 day' $$;
DO $$
DECLARE t text; o text; f text;
BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '+' AND oprleft = 'text'::regtype AND oprright = 'text'::regtype) THEN
    CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = public.tds_textcat);
    CREATE OPERATOR public.+ (LEFTARG = timestamp, RIGHTARG = double precision, FUNCTION = public.tds_addays);
    CREATE OPERATOR public.- (LEFTARG = timestamp, RIGHTARG = double precision, FUNCTION = public.tds_subdays);
    FOREACH t IN ARRAY ARRAY['smallint', 'integer', 'bigint', 'numeric'] LOOP
      FOREACH o IN ARRAY ARRAY['=', '<>', '<', '>', '<=', '>='] LOOP
        f := 'tds_cmp_' || md5(t || o);
        EXECUTE format('CREATE FUNCTION public.%s(a %s, b text) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a::numeric %s b::numeric $f$', f || 'a', t, o);
        EXECUTE format('CREATE FUNCTION public.%s(a text, b %s) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a::numeric %s b::numeric $f$', f || 'b', t, o);
        EXECUTE format('CREATE OPERATOR public.%s (LEFTARG = %s, RIGHTARG = text, FUNCTION = public.%s)', o, t, f || 'a');
        EXECUTE format('CREATE OPERATOR public.%s (LEFTARG = text, RIGHTARG = %s, FUNCTION = public.%s)', o, t, f || 'b');
      END LOOP;
    END LOOP;
    FOREACH o IN ARRAY ARRAY['=', '<>'] LOOP
      f := 'tds_cmpbool_' || md5(o);
      EXECUTE format('CREATE FUNCTION public.%s(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a::int %s b $f$', f || 'a', o);
      EXECUTE format('CREATE FUNCTION public.%s(a integer, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a %s b::int $f$', f || 'b', o);
      EXECUTE format('CREATE OPERATOR public.%s (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = public.%s)', o, f || 'a');
      EXECUTE format('CREATE OPERATOR public.%s (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = public.%s)', o, f || 'b');
    END LOOP;
  END IF;
END $$;
-- 0 and 1 go into bit (boolean) columns as they do in SQL Server
UPDATE pg_cast SET castcontext = 'a' WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;

-- sys.objects and OBJECT_ID for tables, views and functions outside the system schemas
CREATE OR REPLACE VIEW sys.objects AS
  SELECT c.oid::int AS object_id, c.relname::varchar(128) AS name, n.oid::int AS schema_id,
         (CASE c.relkind WHEN 'v' THEN 'V ' ELSE 'U ' END)::char(2) AS type,
         (CASE c.relkind WHEN 'v' THEN 'VIEW' ELSE 'USER_TABLE' END)::varchar(60) AS type_desc
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'v', 'p') AND n.nspname NOT IN ('pg_catalog', 'information_schema', 'public', 'sys', 'pg_toast') AND n.nspname NOT LIKE 'pg_temp%'
  UNION ALL
  SELECT p.oid::int, p.proname::varchar(128), n.oid::int,
         (CASE WHEN NOT p.proretset THEN 'FN' WHEN l.lanname = 'sql' THEN 'IF' ELSE 'TF' END)::char(2),
         (CASE WHEN p.proretset THEN 'SQL_TABLE_VALUED_FUNCTION' ELSE 'SQL_SCALAR_FUNCTION' END)::varchar(60)
  FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace JOIN pg_language l ON l.oid = p.prolang
  WHERE n.nspname NOT IN ('pg_catalog', 'information_schema', 'public', 'sys');
CREATE OR REPLACE VIEW sys.schemas AS SELECT oid::int AS schema_id, nspname::varchar(128) AS name FROM pg_namespace;
CREATE OR REPLACE FUNCTION public.tds_object_id(n text, t text DEFAULT NULL) RETURNS integer LANGUAGE sql STABLE AS $$
  WITH p AS (SELECT string_to_array(lower(replace(replace(replace(n, '[', ''), ']', ''), '"', '')), '.') AS a),
       q AS (SELECT CASE WHEN cardinality(a) > 1 AND a[cardinality(a) - 1] <> '' THEN a[cardinality(a) - 1] ELSE 'dbo' END AS s, a[cardinality(a)] AS o FROM p)
  SELECT o.object_id FROM sys.objects o JOIN sys.schemas s ON s.schema_id = o.schema_id, q
  WHERE s.name = q.s AND o.name = q.o AND (t IS NULL OR rtrim(o.type) = upper(rtrim(t))) LIMIT 1 $$;

-- the host's helper: the parts of a delimited list
CREATE OR REPLACE FUNCTION cdn.split(s text, d text) RETURNS TABLE(val text) LANGUAGE sql IMMUTABLE AS $$
  SELECT btrim(x) FROM unnest(string_to_array(s, d)) AS x $$;
INSERT INTO public.tds_names VALUES ('split', 'split'), ('val', 'val') ON CONFLICT DO NOTHING;
