-- Stand-in for SAP HANA: the PostgreSQL database that stubs/hana/hana-proxy.py puts in front of
-- the clients. Loaded by stubs/start-standins.sh on every start; every statement is idempotent.
-- Names: the proxy keeps all objects in lower case (HANA's upper-case names, quoted or not, arrive
-- here in lower case); the SYS views give them back in upper case, as HANA shows them.

-- Logins: SYSTEM (the HANA administrator), and the product's own logins with the passwords its code
-- sends (003 ConnectionInfo.2/.4).
DO $$
DECLARE r record;
BEGIN
  FOR r IN SELECT * FROM (VALUES ('system', 'Manager1'), ('fenbenexuser', '<db-password>'),
                                 ('appdbuser', 'DB_PASSWORD_PLACEHOLDER')) AS t(n, p) LOOP
    IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = r.n) THEN
      EXECUTE format('CREATE ROLE %I LOGIN SUPERUSER PASSWORD %L', r.n, r.p);
    END IF;
  END LOOP;
END $$;

-- Schemas of a HANA server for SAP Business One: each user's own, FENBENEX, the SBO common ones
-- and two company schemas.
CREATE SCHEMA IF NOT EXISTS system AUTHORIZATION system;
CREATE SCHEMA IF NOT EXISTS fenbenexuser AUTHORIZATION fenbenexuser;
CREATE SCHEMA IF NOT EXISTS appdbuser AUTHORIZATION appdbuser;
CREATE SCHEMA IF NOT EXISTS fenbenex AUTHORIZATION system;
CREATE SCHEMA IF NOT EXISTS sbocommon AUTHORIZATION system;
CREATE SCHEMA IF NOT EXISTS common AUTHORIZATION system;
CREATE SCHEMA IF NOT EXISTS sbodemous AUTHORIZATION system;
CREATE SCHEMA IF NOT EXISTS sbodemoca AUTHORIZATION system;

-- The company header table of each company schema.
CREATE TABLE IF NOT EXISTS sbodemous.oadm ("CompnyName" varchar(100), "CompnyAddr" varchar(254),
  "Country" varchar(3), "MainCurncy" varchar(3));
CREATE TABLE IF NOT EXISTS sbodemoca.oadm ("CompnyName" varchar(100), "CompnyAddr" varchar(254),
  "Country" varchar(3), "MainCurncy" varchar(3));
INSERT INTO sbodemous.oadm SELECT 'OEC Computers US', '1 Main Street, Chicago', 'US', 'USD'
  WHERE NOT EXISTS (SELECT 1 FROM sbodemous.oadm);
INSERT INTO sbodemoca.oadm SELECT 'OEC Computers Canada', '1 King Street, Toronto', 'CA', 'CAD'
  WHERE NOT EXISTS (SELECT 1 FROM sbodemoca.oadm);

-- The Fenbenex database's company, user and user-company tables, which the product's own install makes:
-- empty, with the columns that 003's ConnectionInfo and frmNewServer read on HANA (SetSAPHANAServerParameters,
-- the SSO user, a user's companies) and that 006's first Update Tables fills
-- (frmChooseCompany.WriteInitialCompanyRecords).
CREATE TABLE IF NOT EXISTS fenbenex.wscompany (companydb varchar(30), companyname varchar(100),
  systemtype varchar(20), tenantname varchar(50), tenantport varchar(10), loginsso smallint,
  disabledblogin smallint);
CREATE TABLE IF NOT EXISTS fenbenex.wsusers (userid varchar(36), username varchar(50),
  domainusername varchar(100), password varchar(256), fullname varchar(100), admin smallint,
  securitylvl smallint, useadforpassword smallint, isamuser smallint, isaeuser smallint,
  isawuser smallint, blockaccess smallint, createdby varchar(50), createddate timestamp,
  lastmodifiedby varchar(50), lastmodifieddate timestamp, isdeleted smallint);
CREATE TABLE IF NOT EXISTS fenbenex.wsusercompany (companydb varchar(30), username varchar(50),
  isdefault smallint, lastused timestamp, color integer, lastmodifiedby varchar(50),
  lastmodifieddate timestamp);
ALTER TABLE fenbenex.wscompany OWNER TO system;
ALTER TABLE fenbenex.wsusers OWNER TO system;
ALTER TABLE fenbenex.wsusercompany OWNER TO system;

-- SYS: HANA's catalog views and DUMMY, over the PostgreSQL catalog. Unqualified names (DUMMY,
-- TABLE_COLUMNS) find them because "sys" is last in every search_path.
CREATE SCHEMA IF NOT EXISTS sys AUTHORIZATION system;
CREATE OR REPLACE FUNCTION sys.hana_name(n name) RETURNS varchar LANGUAGE sql IMMUTABLE AS
  $$ SELECT CASE WHEN n::text = lower(n::text) THEN upper(n::text) ELSE n::text END $$;
CREATE OR REPLACE FUNCTION sys.hana_type(t oid) RETURNS varchar LANGUAGE sql STABLE AS
  $$ SELECT CASE typname WHEN 'int2' THEN 'SMALLINT' WHEN 'int4' THEN 'INTEGER' WHEN 'int8' THEN 'BIGINT'
       WHEN 'varchar' THEN 'NVARCHAR' WHEN 'bpchar' THEN 'CHAR' WHEN 'text' THEN 'NCLOB'
       WHEN 'bytea' THEN 'BLOB' WHEN 'numeric' THEN 'DECIMAL' WHEN 'float8' THEN 'DOUBLE'
       WHEN 'float4' THEN 'REAL' WHEN 'bool' THEN 'BOOLEAN' ELSE upper(typname::text) END
     FROM pg_type WHERE oid = t $$;
-- HANA's CURRENT_IDENTITY_VALUE(): the last identity value made in this session, or NULL.
CREATE OR REPLACE FUNCTION sys.current_identity_value() RETURNS bigint LANGUAGE plpgsql AS
  $$ BEGIN RETURN lastval(); EXCEPTION WHEN OTHERS THEN RETURN NULL; END $$;

CREATE OR REPLACE VIEW sys.dummy AS SELECT 'X'::varchar(1) AS dummy;
CREATE OR REPLACE VIEW sys.schemas AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(r.rolname) AS schema_owner,
         'TRUE'::varchar(5) AS has_privileges
  FROM pg_namespace n JOIN pg_roles r ON r.oid = n.nspowner
  WHERE n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema';
CREATE OR REPLACE VIEW sys.objects AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(c.relname) AS object_name,
         c.oid::bigint AS object_oid,
         (CASE c.relkind WHEN 'v' THEN 'VIEW' WHEN 'm' THEN 'VIEW' WHEN 'S' THEN 'SEQUENCE'
                         WHEN 'i' THEN 'INDEX' ELSE 'TABLE' END)::varchar(32) AS object_type
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'p', 'v', 'm', 'S', 'i') AND n.nspname NOT LIKE 'pg\_%'
    AND n.nspname <> 'information_schema'
  UNION ALL
  SELECT sys.hana_name(n.nspname), sys.hana_name(p.proname), p.oid::bigint,
         (CASE p.prokind WHEN 'p' THEN 'PROCEDURE' ELSE 'FUNCTION' END)::varchar(32)
  FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace
  WHERE n.nspname NOT LIKE 'pg\_%' AND n.nspname NOT IN ('information_schema', 'sys');
CREATE OR REPLACE VIEW sys.tables AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(c.relname) AS table_name,
         c.oid::bigint AS table_oid, 'COLUMN'::varchar(16) AS table_type,
         'TRUE'::varchar(5) AS is_column_table
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('r', 'p') AND n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema';
CREATE OR REPLACE VIEW sys.views AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(c.relname) AS view_name,
         c.oid::bigint AS view_oid, pg_get_viewdef(c.oid) AS definition
  FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE c.relkind IN ('v', 'm') AND n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema';
CREATE OR REPLACE VIEW sys.table_columns AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(c.relname) AS table_name,
         c.oid::bigint AS table_oid, sys.hana_name(a.attname) AS column_name, a.attnum::int AS position,
         sys.hana_type(a.atttypid) AS data_type_name,
         (CASE WHEN a.atttypmod > 4 AND a.atttypid IN (1042, 1043) THEN a.atttypmod - 4
               WHEN a.atttypid = 1700 AND a.atttypmod > 4 THEN (a.atttypmod - 4) >> 16
               ELSE a.attlen END)::int AS length,
         (CASE WHEN a.atttypid = 1700 AND a.atttypmod > 4 THEN (a.atttypmod - 4) & 65535 END)::int AS scale,
         (CASE WHEN a.attnotnull THEN 'FALSE' ELSE 'TRUE' END)::varchar(5) AS is_nullable,
         pg_get_expr(d.adbin, d.adrelid) AS default_value,
         (CASE a.attidentity WHEN 'd' THEN 'BY DEFAULT AS IDENTITY' WHEN 'a' THEN 'ALWAYS AS IDENTITY'
          END)::varchar(32) AS generation_type
  FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid
       JOIN pg_namespace n ON n.oid = c.relnamespace
       LEFT JOIN pg_attrdef d ON d.adrelid = a.attrelid AND d.adnum = a.attnum
  WHERE a.attnum > 0 AND NOT a.attisdropped AND c.relkind IN ('r', 'p')
    AND n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema';
CREATE OR REPLACE VIEW sys.view_columns AS
  SELECT sys.hana_name(n.nspname) AS schema_name, sys.hana_name(c.relname) AS view_name,
         c.oid::bigint AS view_oid, sys.hana_name(a.attname) AS column_name, a.attnum::int AS position,
         sys.hana_type(a.atttypid) AS data_type_name
  FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid
       JOIN pg_namespace n ON n.oid = c.relnamespace
  WHERE a.attnum > 0 AND NOT a.attisdropped AND c.relkind IN ('v', 'm')
    AND n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema';
CREATE OR REPLACE VIEW sys.columns AS
  SELECT schema_name, table_name, column_name, position, data_type_name FROM sys.table_columns
  UNION ALL
  SELECT schema_name, view_name, column_name, position, data_type_name FROM sys.view_columns;
CREATE OR REPLACE VIEW sys.users AS
  SELECT sys.hana_name(rolname) AS user_name, oid::bigint AS user_id FROM pg_roles WHERE rolcanlogin AND rolname <> 'postgres';
-- M_DATABASE: the server's version (here PostgreSQL's), as HANA gives it, e.g. 2.00.059.00.1636014262.
CREATE OR REPLACE VIEW sys.m_database AS
  SELECT upper(current_database())::varchar(256) AS database_name, pg_postmaster_start_time()::timestamp AS start_time,
         split_part(current_setting('server_version'), ' ', 1)::varchar(32) AS version;
GRANT USAGE ON SCHEMA sys TO PUBLIC;
GRANT SELECT ON ALL TABLES IN SCHEMA sys TO PUBLIC;

-- HANA keeps no blank padding for CHAR(n)/NCHAR(n) in column tables: they act as VARCHAR(n) (a
-- 'AUTO' stored in CHAR(30) matches LIKE 'AUTO'). Every character(n) column that a client creates
-- or adds becomes varchar(n), and so do those of tables made before this rule.
CREATE OR REPLACE FUNCTION sys.hana_char_columns(t oid) RETURNS void LANGUAGE plpgsql AS $$
DECLARE r record;
BEGIN
  FOR r IN SELECT attname, atttypmod - 4 AS len FROM pg_attribute
           WHERE attrelid = t AND atttypid = 'bpchar'::regtype AND attnum > 0 AND NOT attisdropped LOOP
    EXECUTE format('ALTER TABLE %s ALTER COLUMN %I TYPE varchar(%s)', t::regclass, r.attname, r.len);
  END LOOP;
END $$;
CREATE OR REPLACE FUNCTION sys.hana_char_as_varchar() RETURNS event_trigger LANGUAGE plpgsql AS $$
BEGIN
  PERFORM sys.hana_char_columns(objid) FROM pg_event_trigger_ddl_commands() WHERE object_type = 'table';
END $$;
DROP EVENT TRIGGER IF EXISTS hana_char_as_varchar;
CREATE EVENT TRIGGER hana_char_as_varchar ON ddl_command_end WHEN TAG IN ('CREATE TABLE', 'ALTER TABLE')
  EXECUTE FUNCTION sys.hana_char_as_varchar();
DO $$
DECLARE r record;
BEGIN
  FOR r IN SELECT DISTINCT c.oid FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
           JOIN pg_attribute a ON a.attrelid = c.oid
           WHERE c.relkind = 'r' AND a.atttypid = 'bpchar'::regtype AND a.attnum > 0 AND NOT a.attisdropped
             AND n.nspname NOT LIKE 'pg\_%' AND n.nspname <> 'information_schema' LOOP
    BEGIN
      PERFORM sys.hana_char_columns(r.oid);
    EXCEPTION WHEN OTHERS THEN NULL;     -- e.g. a column a view depends on: left as it is
    END;
  END LOOP;
END $$;

-- HANA's default schema is the user's own; SYS comes last so its views answer unqualified names.
DO $$ BEGIN EXECUTE format('ALTER DATABASE %I SET search_path = "$user", sys', current_database()); END $$;
