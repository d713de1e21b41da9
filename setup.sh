#!/usr/bin/env bash
# Installs what the library needs where it is missing (Mono, Xvfb, PostgreSQL 15), starts
# PostgreSQL and (re)creates the database frmdd that src/Setting.xml points at, with the
# stand-in's SQL (stubs/oracle_compat.sql) and the schema (src/schema.sql).
set -euo pipefail
cd "$(dirname "$0")"
need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
command -v pg_ctlcluster >/dev/null || need+=(postgresql)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi
if ! pg_lsclusters -h 15 main | grep -q online; then
  # a server that no longer runs may have left its socket lock; PostgreSQL refuses to start
  # when the PID in it now belongs to another process
  rm -f /var/run/postgresql/.s.PGSQL.5432 /var/run/postgresql/.s.PGSQL.5432.lock
  pg_ctlcluster 15 main start
fi
psql_() { su postgres -c "psql -q -v ON_ERROR_STOP=1 $*"; }
psql_ "-c \"DROP DATABASE IF EXISTS frmdd\""
psql_ "-c \"DROP ROLE IF EXISTS frmdd\""
psql_ "-c \"CREATE ROLE frmdd LOGIN PASSWORD 'frmdd'\""
psql_ "-c \"CREATE DATABASE frmdd OWNER frmdd\""
cat stubs/oracle_compat.sql src/schema.sql | PGPASSWORD=frmdd psql -q -v ON_ERROR_STOP=1 -h localhost -U frmdd frmdd
