#!/usr/bin/env bash
# Starts the service's own PostgreSQL cluster on localhost, port 54329 (run as root: the server runs
# as the postgres user), and loads DAL/schema.sql into a new, empty database "pelrotec".
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=/tmp/pelrotec-pgdata
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
pg() { runuser -u postgres -- "$bin/$@"; }
if [ ! -s "$data/PG_VERSION" ]; then
    mkdir -p "$data" && chown postgres "$data"
    pg initdb -D "$data" -A trust -U postgres >/dev/null
fi
if ! pg pg_ctl -D "$data" status >/dev/null; then
    pg pg_ctl -D "$data" -w -l "$data/server.log" -o "-p 54329 -c listen_addresses=localhost -k /tmp" start >/dev/null
fi
psql() { PGOPTIONS=--client-min-messages=warning "$bin/psql" -q -v ON_ERROR_STOP=1 -h localhost -p 54329 -U postgres "$@"; }
psql -d postgres -c "drop database if exists pelrotec with (force)" -c "create database pelrotec"
psql -d pelrotec -f "$here/DAL/schema.sql"
echo "PostgreSQL on localhost:54329, database pelrotec ready"
