#!/bin/bash
# Sets up the AS/400 stand-in: starts PostgreSQL, creates role and database obvotix, loads
# schema.sql (dropping the old schemas) and writes the system ODBC DSN OBVOTIX.
# Run as root; needs the Debian packages postgresql, odbc-postgresql and unixodbc.
set -e
cd "$(dirname "$0")"

for c in pg_lsclusters pg_ctlcluster odbcinst; do
  command -v $c >/dev/null || { echo "setup.sh: $c missing (apt-get install postgresql odbc-postgresql unixodbc)" >&2; exit 1; }
done

read -r VER NAME <<<"$(pg_lsclusters -h | awk 'NR==1 {print $1, $2}')"
if [ -z "$VER" ]; then
  VER=$(ls /usr/lib/postgresql | sort -V | tail -1); NAME=main
  pg_createcluster "$VER" "$NAME"
fi
pg_lsclusters -h | awk -v v="$VER" -v n="$NAME" '$1==v && $2==n' | grep -q online \
  || pg_ctlcluster "$VER" "$NAME" start
PORT=$(pg_lsclusters -h | awk -v v="$VER" -v n="$NAME" '$1==v && $2==n {print $3}')

pgsql() { runuser -u postgres -- psql -p "$PORT" -v ON_ERROR_STOP=1 -qtA -c "$1"; }
for i in $(seq 30); do pgsql 'select 1' >/dev/null 2>&1 && break; sleep 1; done

if [ "$(pgsql "select 1 from pg_roles where rolname = 'obvotix'")" = 1 ]; then
  pgsql "alter role obvotix login createrole password 'obvotix'"
else
  pgsql "create role obvotix login createrole password 'obvotix'"
fi
[ "$(pgsql "select 1 from pg_database where datname = 'obvotix'")" = 1 ] \
  || pgsql 'create database obvotix owner obvotix'

PGPASSWORD=obvotix psql -h localhost -p "$PORT" -U obvotix -d obvotix -v ON_ERROR_STOP=1 -q \
  -c 'SET client_min_messages = warning' -f schema.sql

odbcinst -q -d -n "PostgreSQL Unicode" >/dev/null 2>&1 \
  || { echo "setup.sh: ODBC driver 'PostgreSQL Unicode' not in /etc/odbcinst.ini (odbc-postgresql)" >&2; exit 1; }
DSN=$(mktemp)
cat >"$DSN" <<EOF
[OBVOTIX]
Description=OBVOTIX AS/400 stand-in
Driver=PostgreSQL Unicode
Servername=localhost
Port=$PORT
Database=obvotix
Username=obvotix
Password=obvotix
EOF
odbcinst -u -s -l -n OBVOTIX >/dev/null 2>&1 || true
odbcinst -i -s -l -f "$DSN" >/dev/null
rm -f "$DSN"
echo "OBVOTIX database ready (PostgreSQL $VER/$NAME port $PORT, DSN OBVOTIX)"
