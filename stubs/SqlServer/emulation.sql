-- Stand-in for SQL Server on PostgreSQL: what the database needs so that the stand-in's sessions behave like SQL Server.
-- stubs/SqlServer/start loads it into a new database before db/*.sql, with search_path dbo, pg_catalog, public (the
-- stand-in's sessions use the same path, so these objects come before PostgreSQL's own of the same name).

CREATE SCHEMA IF NOT EXISTS dbo;

-- SQL Server types PostgreSQL lacks. A table column of one of these domains goes back to the client with that type;
-- bit is boolean, datetime2 timestamp, decimal(p,s) numeric(p,s), varchar(n)/nvarchar(n) varchar(n).
CREATE DOMAIN dbo.tinyint AS smallint CHECK (VALUE BETWEEN 0 AND 255);
CREATE DOMAIN dbo.money AS numeric(19,4);
CREATE DOMAIN dbo.smallmoney AS numeric(10,4);
CREATE DOMAIN dbo.datetime AS timestamp(3);
CREATE DOMAIN dbo.smalldatetime AS timestamp(0);

-- SUSER_SNAME(): the login of the TDS session (the stand-in sets syvoza.login), else the PostgreSQL user.
CREATE FUNCTION dbo.suser_sname() RETURNS varchar(128) LANGUAGE sql STABLE
AS $$ SELECT coalesce(nullif(current_setting('syvoza.login', true), ''), session_user) $$;

-- GETDATE(): now, in datetime's steps of 1/300 s as the stand-in sends them (so LINQ to SQL's update checks match).
CREATE FUNCTION dbo.getdate() RETURNS timestamp(3) LANGUAGE sql STABLE AS $$
SELECT date_trunc('second', t) + round(round(extract(microseconds FROM t)::integer % 1000000 / 1000.0 * 0.3) / 0.3) * interval '1 millisecond'
FROM localtimestamp t $$;

-- SCOPE_IDENTITY(): the last identity (sequence) value of the session, NULL before any.
CREATE FUNCTION dbo.scope_identity() RETURNS bigint LANGUAGE plpgsql VOLATILE
AS $$ BEGIN RETURN lastval(); EXCEPTION WHEN object_not_in_prerequisite_state THEN RETURN NULL; END $$;

CREATE FUNCTION dbo.len(s text) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(rtrim(s)) $$;
-- DATALENGTH: bytes; the stand-in passes nvarchar parameters as text (2 bytes a character), varchar ones as varchar.
CREATE FUNCTION dbo.datalength(s text) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT 2 * length(s) $$;
CREATE FUNCTION dbo.datalength(s varchar) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT octet_length(convert_to(s, 'WIN1252')) $$;
CREATE FUNCTION dbo.charindex(needle text, haystack text, start integer DEFAULT 1) RETURNS integer LANGUAGE sql IMMUTABLE
AS $$ SELECT CASE WHEN p = 0 THEN 0 ELSE p + greatest(start, 1) - 1 END FROM strpos(substr(haystack, greatest(start, 1)), needle) p $$;
CREATE FUNCTION dbo.year(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(year FROM d)::integer $$;
CREATE FUNCTION dbo.month(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(month FROM d)::integer $$;
CREATE FUNCTION dbo.day(d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(day FROM d)::integer $$;
CREATE FUNCTION dbo.newid() RETURNS uuid LANGUAGE sql VOLATILE AS $$ SELECT gen_random_uuid() $$;

-- DATEPART, DATEADD, DATEDIFF with SQL Server's part names and abbreviations (the translator quotes the part).
-- Week days count from Monday (SET DATEFIRST 1, as for a French login).
CREATE FUNCTION dbo.datepart(part text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE
  WHEN part IN ('year', 'yy', 'yyyy') THEN extract(year FROM d)
  WHEN part IN ('quarter', 'qq', 'q') THEN extract(quarter FROM d)
  WHEN part IN ('month', 'mm', 'm') THEN extract(month FROM d)
  WHEN part IN ('dayofyear', 'dy', 'y') THEN extract(doy FROM d)
  WHEN part IN ('day', 'dd', 'd') THEN extract(day FROM d)
  WHEN part IN ('week', 'wk', 'ww') THEN (extract(doy FROM d)::integer + extract(isodow FROM date_trunc('year', d))::integer - 2) / 7 + 1
  WHEN part IN ('weekday', 'dw', 'w') THEN extract(isodow FROM d)
  WHEN part IN ('iso_week', 'isowk', 'isoww') THEN extract(week FROM d)
  WHEN part IN ('hour', 'hh') THEN extract(hour FROM d)
  WHEN part IN ('minute', 'mi', 'n') THEN extract(minute FROM d)
  WHEN part IN ('second', 'ss', 's') THEN floor(extract(second FROM d))
  WHEN part IN ('millisecond', 'ms') THEN floor(extract(milliseconds FROM d))::integer % 1000
END::integer $$;

CREATE FUNCTION dbo.dateadd(part text, n double precision, d timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
SELECT CASE
  WHEN part IN ('year', 'yy', 'yyyy') THEN d + make_interval(years => trunc(n)::integer)
  WHEN part IN ('quarter', 'qq', 'q') THEN d + make_interval(months => 3 * trunc(n)::integer)
  WHEN part IN ('month', 'mm', 'm') THEN d + make_interval(months => trunc(n)::integer)
  WHEN part IN ('dayofyear', 'dy', 'y', 'day', 'dd', 'd', 'weekday', 'dw', 'w') THEN d + make_interval(days => trunc(n)::integer)
  WHEN part IN ('week', 'wk', 'ww') THEN d + make_interval(weeks => trunc(n)::integer)
  WHEN part IN ('hour', 'hh') THEN d + make_interval(hours => trunc(n)::integer)
  WHEN part IN ('minute', 'mi', 'n') THEN d + make_interval(mins => trunc(n)::integer)
  WHEN part IN ('second', 'ss', 's') THEN d + make_interval(secs => trunc(n))
  WHEN part IN ('millisecond', 'ms') THEN d + make_interval(secs => trunc(n) / 1000)
END $$;

-- DATEDIFF counts the boundaries crossed between a and b (weeks from Sunday, as SQL Server does).
CREATE FUNCTION dbo.datediff(part text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE
  WHEN part IN ('year', 'yy', 'yyyy') THEN extract(year FROM b) - extract(year FROM a)
  WHEN part IN ('quarter', 'qq', 'q') THEN (extract(year FROM b) * 4 + extract(quarter FROM b)) - (extract(year FROM a) * 4 + extract(quarter FROM a))
  WHEN part IN ('month', 'mm', 'm') THEN (extract(year FROM b) * 12 + extract(month FROM b)) - (extract(year FROM a) * 12 + extract(month FROM a))
  WHEN part IN ('dayofyear', 'dy', 'y', 'day', 'dd', 'd', 'weekday', 'dw', 'w') THEN b::date - a::date
  WHEN part IN ('week', 'wk', 'ww') THEN floor((b::date - date '1899-12-31') / 7.0) - floor((a::date - date '1899-12-31') / 7.0)
  WHEN part IN ('hour', 'hh') THEN extract(epoch FROM date_trunc('hour', b) - date_trunc('hour', a)) / 3600
  WHEN part IN ('minute', 'mi', 'n') THEN extract(epoch FROM date_trunc('minute', b) - date_trunc('minute', a)) / 60
  WHEN part IN ('second', 'ss', 's') THEN extract(epoch FROM date_trunc('second', b) - date_trunc('second', a))
  WHEN part IN ('millisecond', 'ms') THEN floor(extract(epoch FROM b - a) * 1000)
END::integer $$;

-- COUNT is int, SUM and AVG over int are int on SQL Server (PostgreSQL gives bigint and numeric); SUM over bigint stays bigint.
CREATE AGGREGATE dbo.count(*) (SFUNC = int4inc, STYPE = integer, INITCOND = '0');
CREATE AGGREGATE dbo.count("any") (SFUNC = int8inc_any, STYPE = bigint, INITCOND = '0', FINALFUNC = int4);
CREATE FUNCTION dbo.sum_smallint(s integer, v smallint) RETURNS integer LANGUAGE sql IMMUTABLE
AS $$ SELECT CASE WHEN v IS NULL THEN s ELSE coalesce(s, 0) + v END $$;
CREATE AGGREGATE dbo.sum(smallint) (SFUNC = dbo.sum_smallint, STYPE = integer);
CREATE AGGREGATE dbo.sum(integer) (SFUNC = int4pl, STYPE = integer);
CREATE AGGREGATE dbo.sum(bigint) (SFUNC = int8pl, STYPE = bigint);
CREATE FUNCTION dbo.avg_final(s bigint[]) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT (s[2] / nullif(s[1], 0))::integer $$;
CREATE AGGREGATE dbo.avg(integer) (SFUNC = int4_avg_accum, STYPE = bigint[], INITCOND = '{0,0}', FINALFUNC = dbo.avg_final);
CREATE AGGREGATE dbo.avg(smallint) (SFUNC = int2_avg_accum, STYPE = bigint[], INITCOND = '{0,0}', FINALFUNC = dbo.avg_final);

-- bit columns compared with 0 and 1, as LINQ to SQL writes them ([t0].[actif] = 1).
CREATE FUNCTION dbo.bit_eq(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS $$ SELECT a = (b <> 0) $$;
CREATE FUNCTION dbo.bit_ne(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS $$ SELECT a <> (b <> 0) $$;
CREATE FUNCTION dbo.int_bit_eq(a integer, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS $$ SELECT (a <> 0) = b $$;
CREATE FUNCTION dbo.int_bit_ne(a integer, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE STRICT AS $$ SELECT (a <> 0) <> b $$;
CREATE OPERATOR dbo.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = dbo.bit_eq, COMMUTATOR = OPERATOR(dbo.=), NEGATOR = OPERATOR(dbo.<>));
CREATE OPERATOR dbo.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = dbo.bit_ne, COMMUTATOR = OPERATOR(dbo.<>), NEGATOR = OPERATOR(dbo.=));
CREATE OPERATOR dbo.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = dbo.int_bit_eq, COMMUTATOR = OPERATOR(dbo.=), NEGATOR = OPERATOR(dbo.<>));
CREATE OPERATOR dbo.<> (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = dbo.int_bit_ne, COMMUTATOR = OPERATOR(dbo.<>), NEGATOR = OPERATOR(dbo.=));

-- + joins strings.
CREATE OPERATOR dbo.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
