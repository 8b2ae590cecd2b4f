#!/usr/bin/env bash
# Makes the PostgreSQL role valsanor (password valsanor) and the database valsanor, loaded from
# stubs/sqlserver.sql: the stand-in for the ERP's SQL Server. Run as root with PostgreSQL running;
# a database valsanor that already exists is left as it is.
set -euo pipefail
cd "$(dirname "$0")"
su postgres -c "psql -v ON_ERROR_STOP=1 -q" <<'SQL'
DO $$ BEGIN
  IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'valsanor') THEN
    CREATE ROLE valsanor LOGIN PASSWORD 'valsanor' CREATEDB;
  END IF;
END $$;
SQL
if [ -z "$(su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'valsanor'\"")" ]; then
  su postgres -c "createdb -O valsanor valsanor"
  PGPASSWORD=valsanor psql -h localhost -U valsanor -d valsanor -v ON_ERROR_STOP=1 -q -f sqlserver.sql
fi
