#!/usr/bin/env bash
# Starts the local PostgreSQL and creates the role and database of MiteRio/MiteRio.ini, with the
# SQL Server stand-in (stubs/SqlServer/tsql.sql), the schema and the start rows. `--fresh` drops the database first.
set -euo pipefail
cd "$(dirname "$0")/.."
ini() { sed -n "/^\[DB\]/,/^\[/p" MiteRio/MiteRio.ini | sed -n "s/^$1=//p" | tr -d '\r'; }
db=$(ini Database); user=$(ini User); pass=$(ini Password)
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
log=/var/log/postgresql/postgresql-$ver-main.log
# A cluster that a stopped machine left unable to start is made anew: it holds only what this script loads.
if ! pg_ctlcluster "$ver" main status >/dev/null 2>&1 && ! pg_ctlcluster "$ver" main start; then
    tail -5 "$log" || true
    pg_dropcluster --stop "$ver" main || rm -rf "/var/lib/postgresql/$ver/main" "/etc/postgresql/$ver/main"
    pg_createcluster --start "$ver" main >/dev/null
fi
for i in $(seq 60); do timeout 10 su postgres -c "psql -qAt -c 'select 1'" >/dev/null 2>&1 && break; sleep 1; done
timeout 10 su postgres -c "psql -qAt -c 'select 1'" >/dev/null || { echo "PostgreSQL does not answer"; tail -20 "$log"; exit 1; }
su postgres -c "psql -qAt -c \"select 1 from pg_roles where rolname='$user'\"" | grep -q 1 \
    || su postgres -c "psql -q -c \"create role $user login password '$pass'\""
[ "${1:-}" != --fresh ] || su postgres -c "dropdb --if-exists $db"
su postgres -c "psql -qAt -c \"select 1 from pg_database where datname='$db'\"" | grep -q 1 \
    || su postgres -c "createdb -O $user $db"
for f in stubs/SqlServer/tsql.sql db/schema.sql db/data.sql; do
    PGPASSWORD="$pass" psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U "$user" -d "$db" -f "$f"
done
