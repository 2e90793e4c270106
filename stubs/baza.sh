#!/bin/sh
# Uruchamia PostgreSQL (jako root) i ładuje od nowa bazę zastępczą stubs/baza.sql (rola i baza: optima).
set -e
cd "$(dirname "$0")"
pg_ctlcluster 15 main start >/dev/null 2>&1 || pg_ctlcluster 15 main status >/dev/null
su postgres -c "psql -qtA -c \"select 1 from pg_roles where rolname = 'optima'\"" | grep -q 1 ||
  su postgres -c "psql -q -c \"create role optima login password 'optima'\" -c 'create database optima owner optima'"
PGPASSWORD=optima psql -q -v ON_ERROR_STOP=1 -h localhost -U optima -d optima -f baza.sql
