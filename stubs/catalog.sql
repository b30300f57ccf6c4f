-- Part of the SQL Server stand-in (stubs/) for SQLtool2005:
-- makes in PostgreSQL what the forms' T-SQL needs, over PostgreSQL's own catalogs.
-- Load as a superuser into template1 and postgres (once, on a fresh cluster).
-- Sessions use search_path public,dbo: SQL Server 2005 views are in schema sys,
-- SQL Server 2000 tables, functions, the tinyint type and the bit = int operator in dbo.
-- Object ids are oids as int; user objects are those outside pg_*, information_schema, sys, dbo.
CREATE SCHEMA sys;
CREATE SCHEMA dbo;

-- Creation/modification dates, recorded by event triggers (bottom of file).
CREATE TABLE sys.objdates (objid oid PRIMARY KEY, create_date timestamp, modify_date timestamp);

CREATE VIEW sys.schemas AS
SELECT nspname::text AS name, oid::int AS schema_id FROM pg_namespace
WHERE nspname !~ '^(pg_|information_schema$|sys$|dbo$)';

-- SQL Server types and the PostgreSQL type each stands for (sql_variant: anything else).
CREATE VIEW sys.type_map (name, id, len, prec, scale, pg) AS VALUES
 ('nvarchar', 231, 8000, 0, 0, 'varchar'), ('nchar', 239, 8000, 0, 0, 'bpchar'),
 ('ntext', 99, 16, 0, 0, 'text'), ('int', 56, 4, 10, 0, 'int4'),
 ('smallint', 52, 2, 5, 0, 'int2'), ('bigint', 127, 8, 19, 0, 'int8'),
 ('decimal', 106, 17, 38, 0, 'numeric'), ('datetime', 61, 8, 23, 3, 'timestamp'),
 ('datetimeoffset', 43, 10, 34, 7, 'timestamptz'), ('date', 40, 3, 10, 0, 'date'),
 ('bit', 104, 1, 1, 0, 'bool'), ('float', 62, 8, 53, 0, 'float8'),
 ('real', 59, 4, 24, 0, 'float4'), ('varbinary', 165, 8000, 0, 0, 'bytea'),
 ('uniqueidentifier', 36, 16, 0, 0, 'uuid'), ('money', 60, 8, 19, 4, 'money'),
 ('sql_variant', 98, 8016, 0, 0, NULL);

CREATE VIEW sys.types AS
SELECT name, id AS system_type_id, id AS user_type_id, 4 AS schema_id, len AS max_length,
       prec AS precision, scale, 1 AS is_nullable, 0 AS is_user_defined
FROM sys.type_map;

-- SQL Server type of a PostgreSQL type and typmod (a domain as its base type);
-- max_length in bytes (2 per character, -1 when unlimited).
CREATE FUNCTION sys.typeinfo(typ oid, mod int, OUT id int, OUT max_length int,
                             OUT prec int, OUT scale int)
LANGUAGE sql STABLE AS $$
SELECT coalesce(m.id, 98),
       CASE WHEN b.n IN ('varchar', 'bpchar') THEN CASE WHEN b.m >= 4 THEN 2 * (b.m - 4) ELSE -1 END
            WHEN b.n = 'numeric' THEN CASE WHEN b.p <= 9 THEN 5 WHEN b.p <= 19 THEN 9
                                           WHEN b.p <= 28 THEN 13 ELSE 17 END
            ELSE coalesce(m.len, 8016) END,
       CASE WHEN b.n = 'numeric' THEN b.p ELSE coalesce(m.prec, 0) END,
       CASE WHEN b.n = 'numeric' THEN b.s ELSE coalesce(m.scale, 0) END
FROM (SELECT n, m, CASE WHEN m >= 4 THEN (m - 4) >> 16 ELSE 38 END AS p,
             CASE WHEN m >= 4 THEN (m - 4) & 65535 ELSE 0 END AS s
      FROM (SELECT coalesce(bt.typname, t.typname)::text AS n,
                   CASE WHEN t.typtype = 'd' THEN t.typtypmod ELSE mod END AS m
            FROM pg_type t LEFT JOIN pg_type bt ON t.typtype = 'd' AND bt.oid = t.typbasetype
            WHERE t.oid = typ) x) b
LEFT JOIN sys.type_map m ON m.pg = b.n $$;

-- User tables U, views V, procedures P, functions FN, and the constraints and
-- defaults (D) of tables; a child without dates of its own takes its parent's.
-- Materialized (also all_columns, extended_properties), so that callers' conditions
-- (OBJECTPROPERTY, OBJECT_ID ...) are tried on user objects only.
CREATE VIEW sys.all_objects AS WITH o AS MATERIALIZED (
SELECT x.name, x.id::int AS object_id, x.sch::int AS schema_id,
       coalesce(x.par::int, 0) AS parent_object_id, x.type, 0 AS is_ms_shipped,
       coalesce(d.create_date, pd.create_date) AS create_date,
       coalesce(d.modify_date, pd.modify_date) AS modify_date
FROM (SELECT relname::text, oid, relnamespace, NULL::oid, 'U' FROM pg_class WHERE relkind IN ('r', 'p')
      UNION ALL SELECT relname::text, oid, relnamespace, NULL, 'V' FROM pg_class WHERE relkind IN ('v', 'm')
      UNION ALL SELECT proname::text, oid, pronamespace, NULL, 'P' FROM pg_proc WHERE prokind = 'p'
      UNION ALL SELECT proname::text, oid, pronamespace, NULL, 'FN' FROM pg_proc WHERE prokind = 'f'
      UNION ALL
      SELECT conname::text, oid, connamespace, conrelid,
             CASE contype WHEN 'p' THEN 'PK' WHEN 'u' THEN 'UQ' WHEN 'f' THEN 'F' ELSE 'C' END
      FROM pg_constraint WHERE conrelid <> 0 AND contype IN ('p', 'u', 'f', 'c')
      UNION ALL
      SELECT 'DF_' || c.relname || '_' || a.attname, d.oid, c.relnamespace, d.adrelid, 'D'
      FROM pg_attrdef d JOIN pg_class c ON c.oid = d.adrelid
      JOIN pg_attribute a ON a.attrelid = d.adrelid AND a.attnum = d.adnum
     ) x (name, id, sch, par, type)
JOIN sys.schemas s ON s.schema_id = x.sch::int
LEFT JOIN sys.objdates d ON d.objid = x.id
LEFT JOIN sys.objdates pd ON pd.objid = x.par)
SELECT * FROM o;

CREATE VIEW sys.tables AS SELECT * FROM sys.all_objects WHERE type = 'U';
CREATE VIEW sys.all_views AS SELECT * FROM sys.all_objects WHERE type = 'V';

CREATE VIEW sys.databases AS
SELECT datname::text AS name, oid::int AS database_id FROM pg_database
WHERE datallowconn AND NOT datistemplate;

CREATE VIEW sys.all_columns AS WITH v AS MATERIALIZED (
SELECT a.attrelid::int AS object_id, a.attname::text AS name, a.attnum::int AS column_id,
       t.id AS system_type_id, t.id AS user_type_id, t.max_length, t.prec AS precision, t.scale,
       (NOT a.attnotnull)::int AS is_nullable,
       CASE WHEN t.id IN (99, 231, 239) THEN coalesce(nullif(co.collname::text, 'default'),
            (SELECT datcollate::text FROM pg_database WHERE datname = current_database()))
       END AS collation_name,
       coalesce(d.oid::int, 0) AS default_object_id
FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid AND c.relkind IN ('r', 'p', 'v', 'm')
JOIN sys.schemas s ON s.schema_id = c.relnamespace::int
CROSS JOIN LATERAL sys.typeinfo(a.atttypid, a.atttypmod) t
LEFT JOIN pg_collation co ON co.oid = a.attcollation
LEFT JOIN pg_attrdef d ON d.adrelid = a.attrelid AND d.adnum = a.attnum
WHERE a.attnum > 0 AND NOT a.attisdropped ORDER BY a.attrelid, a.attnum)
SELECT * FROM v;

-- IN/INOUT/VARIADIC arguments; PostgreSQL keeps no parameter lengths (varchar: -1).
CREATE VIEW sys.all_parameters AS
SELECT p.oid::int AS object_id, '@' || coalesce(nullif(p.proargnames[a.n], ''), 'p' || a.n) AS name,
       (row_number() OVER (PARTITION BY p.oid ORDER BY a.n))::int AS parameter_id,
       t.id AS system_type_id, t.id AS user_type_id, t.max_length, t.prec AS precision, t.scale,
       coalesce(p.proargmodes[a.n] = 'b', false)::int AS is_output
FROM pg_proc p JOIN sys.schemas s ON s.schema_id = p.pronamespace::int AND p.prokind IN ('p', 'f')
CROSS JOIN LATERAL unnest(coalesce(p.proallargtypes, p.proargtypes::oid[])) WITH ORDINALITY a (typ, n)
CROSS JOIN LATERAL sys.typeinfo(a.typ, -1) t
WHERE coalesce(p.proargmodes[a.n], 'i') IN ('i', 'b', 'v');

CREATE VIEW sys.extended_properties AS WITH v AS MATERIALIZED (
SELECT 1 AS class, o.object_id AS major_id, d.objsubid AS minor_id,
       'MS_Description'::text AS name, d.description AS value
FROM pg_description d JOIN sys.all_objects o ON o.object_id = d.objoid::int
WHERE d.classoid IN ('pg_class'::regclass, 'pg_proc'::regclass, 'pg_constraint'::regclass))
SELECT * FROM v;

-- Definitions in SQL Server's form: ((0)), ('abc'), (now()).
CREATE VIEW sys.default_constraints AS
SELECT o.name, o.object_id, o.parent_object_id, d.adnum::int AS parent_column_id, o.type,
       CASE WHEN e ~ '^-?[0-9.]+$' THEN '((' || e || '))' ELSE '(' || e || ')' END AS definition
FROM pg_attrdef d JOIN sys.all_objects o ON o.object_id = d.oid::int
CROSS JOIN LATERAL regexp_replace(regexp_replace(pg_get_expr(d.adbin, d.adrelid),
  '^''(-[0-9.]+)''::(integer|bigint|smallint|numeric|real|double precision)$', '\1'),
  '::[a-z][a-z ]*[a-z](\(\d+(,\d+)?\))?', '', 'g') e;

-- Index 1 (clustered) is the primary key, the others follow in oid order from 2.
CREATE VIEW sys.indexes AS
SELECT i.indrelid::int AS object_id, c.relname::text AS name,
       (row_number() OVER (PARTITION BY i.indrelid ORDER BY i.indisprimary DESC, i.indexrelid)
        + CASE WHEN bool_or(i.indisprimary) OVER (PARTITION BY i.indrelid) THEN 0 ELSE 1 END)::int AS index_id,
       CASE WHEN i.indisprimary THEN 1 ELSE 2 END AS type,
       i.indisunique::int AS is_unique, i.indisprimary::int AS is_primary_key
FROM pg_index i JOIN pg_class c ON c.oid = i.indexrelid
JOIN sys.tables t ON t.object_id = i.indrelid::int;

CREATE VIEW sys.index_columns AS
SELECT x.object_id, x.index_id, k.n::int AS index_column_id, k.att::int AS column_id,
       CASE WHEN k.n <= i.indnkeyatts THEN k.n ELSE 0 END::int AS key_ordinal,
       (k.n > i.indnkeyatts)::int AS is_included_column
FROM pg_index i JOIN pg_class c ON c.oid = i.indexrelid
JOIN sys.indexes x ON x.object_id = i.indrelid::int AND x.name = c.relname::text
CROSS JOIN LATERAL unnest(i.indkey::int2[]) WITH ORDINALITY k (att, n);

-- SQL Server 2000 system tables.
CREATE VIEW dbo.sysdatabases AS SELECT name, database_id AS dbid FROM sys.databases;

CREATE VIEW dbo.sysobjects AS
SELECT object_id AS id, name, type AS xtype,
       CASE WHEN type IN ('PK', 'UQ') THEN 'K' ELSE type END AS type, schema_id AS uid,
       parent_object_id AS parent_obj, create_date AS crdate, modify_date AS refdate
FROM sys.all_objects;

CREATE VIEW dbo.syscolumns AS
SELECT object_id AS id, name, column_id AS colid, system_type_id AS xtype, user_type_id AS xusertype,
       max_length AS length, precision AS xprec, scale AS xscale, is_nullable AS isnullable,
       collation_name AS collation, default_object_id AS cdefault
FROM sys.all_columns
UNION ALL
SELECT object_id, name, parameter_id, system_type_id, user_type_id, max_length, precision, scale, 1, NULL, 0
FROM sys.all_parameters;

CREATE VIEW dbo.systypes AS
SELECT name, system_type_id AS xtype, user_type_id AS xusertype, max_length AS length,
       precision AS xprec, scale AS xscale
FROM sys.types;

CREATE VIEW dbo.sysproperties AS
SELECT major_id AS id, minor_id AS smallid, CASE minor_id WHEN 0 THEN 3 ELSE 4 END AS type, name, value
FROM sys.extended_properties;

CREATE VIEW dbo.syscomments AS
SELECT object_id AS id, 1 AS colid, definition AS text FROM sys.default_constraints
UNION ALL
SELECT object_id, 1, CASE WHEN type = 'V'
                          THEN 'CREATE VIEW ' || name || E' AS\n' || pg_get_viewdef(object_id::oid)
                          ELSE pg_get_functiondef(object_id::oid) END
FROM sys.all_objects WHERE type IN ('V', 'P', 'FN');

CREATE VIEW dbo.sysindexes AS SELECT object_id AS id, index_id AS indid, name FROM sys.indexes;

CREATE VIEW dbo.sysindexkeys AS
SELECT object_id AS id, index_id AS indid, column_id AS colid, key_ordinal AS keyno
FROM sys.index_columns WHERE key_ordinal > 0;

-- Functions, type and operator the queries use.
CREATE DOMAIN dbo.tinyint AS int2 CHECK (VALUE BETWEEN 0 AND 255);

CREATE FUNCTION dbo.quotename(text) RETURNS text LANGUAGE sql IMMUTABLE
AS $$ SELECT '[' || replace($1, ']', ']]') || ']' $$;

-- name, [name] or schema.name (dbo stands for public); a name not found as written is
-- tried in lower case. Index lookups: queries call these once per row.
CREATE FUNCTION dbo.object_id(text) RETURNS int LANGUAGE sql STABLE AS $$
WITH p AS (SELECT a[cardinality(a)] AS n, a[cardinality(a) - 1] AS sch
           FROM (SELECT array_agg(replace(regexp_replace(r.m[1], '^\[(.*)\]$', '\1'), ']]', ']') ORDER BY r.n) AS a
                 FROM regexp_matches($1, '(\[(?:[^]]|\]\])*\]|[^.]+)', 'g') WITH ORDINALITY r (m, n)) x)
SELECT o.id::int FROM p, LATERAL (
    SELECT oid AS id, relnamespace AS ns, relname AS nm FROM pg_class
    WHERE relname = ANY (ARRAY[n, lower(n)]::name[]) AND relkind IN ('r', 'p', 'v', 'm')
    UNION ALL SELECT oid, pronamespace, proname FROM pg_proc
    WHERE proname = ANY (ARRAY[n, lower(n)]::name[]) AND prokind IN ('p', 'f')) o
JOIN sys.schemas s ON s.schema_id = o.ns::int
WHERE sch IS NULL OR lower(sch) IN (lower(s.name), CASE s.name WHEN 'public' THEN 'dbo' END)
ORDER BY o.nm = n DESC, s.name = 'public' DESC LIMIT 1 $$;

-- IsUserTable, IsView, IsProcedure of a user object: 1 or 0 (0 for system objects), NULL for no object.
CREATE FUNCTION dbo.objectproperty(int, text) RETURNS int LANGUAGE sql STABLE AS $$
SELECT CASE lower($2) WHEN 'isusertable' THEN (u AND t = 'U')::int WHEN 'isview' THEN (u AND t = 'V')::int
                      WHEN 'isprocedure' THEN (u AND t = 'P')::int END
FROM (SELECT CASE WHEN relkind IN ('r', 'p') THEN 'U' WHEN relkind IN ('v', 'm') THEN 'V' ELSE '' END, relnamespace
      FROM pg_class WHERE oid = $1::oid
      UNION ALL SELECT CASE prokind WHEN 'p' THEN 'P' ELSE '' END, pronamespace FROM pg_proc WHERE oid = $1::oid
      UNION ALL SELECT '', connamespace FROM pg_constraint WHERE oid = $1::oid
      UNION ALL SELECT '', relnamespace FROM pg_attrdef d JOIN pg_class c ON c.oid = d.adrelid
      WHERE d.oid = $1::oid) o (t, ns),
LATERAL (SELECT EXISTS (SELECT FROM sys.schemas WHERE schema_id = o.ns::int)) x (u) $$;

CREATE FUNCTION dbo.bit_eq_int(bit, int) RETURNS boolean LANGUAGE sql IMMUTABLE
AS $$ SELECT $1::int = $2 $$;
CREATE OPERATOR dbo.= (LEFTARG = bit, RIGHTARG = int, FUNCTION = dbo.bit_eq_int);

GRANT USAGE ON SCHEMA sys, dbo TO PUBLIC;
GRANT SELECT ON ALL TABLES IN SCHEMA sys, dbo TO PUBLIC;

-- Record dates of any role's DDL: created (first seen) and modified (seen again).
CREATE FUNCTION sys.ddl_end() RETURNS event_trigger LANGUAGE plpgsql SECURITY DEFINER
SET search_path = pg_catalog, pg_temp AS $$
BEGIN
  INSERT INTO sys.objdates
  SELECT DISTINCT objid, localtimestamp, localtimestamp FROM pg_event_trigger_ddl_commands() WHERE objid <> 0
  ON CONFLICT (objid) DO UPDATE SET modify_date = excluded.modify_date;
END $$;

CREATE FUNCTION sys.ddl_drop() RETURNS event_trigger LANGUAGE plpgsql SECURITY DEFINER
SET search_path = pg_catalog, pg_temp AS $$
BEGIN
  DELETE FROM sys.objdates
  WHERE objid IN (SELECT objid FROM pg_event_trigger_dropped_objects() WHERE objsubid = 0);
END $$;

CREATE EVENT TRIGGER sys_ddl_end ON ddl_command_end EXECUTE FUNCTION sys.ddl_end();
CREATE EVENT TRIGGER sys_ddl_drop ON sql_drop EXECUTE FUNCTION sys.ddl_drop();
