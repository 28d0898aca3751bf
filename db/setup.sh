#!/usr/bin/env bash
# Starts PostgreSQL when it is not running, creates the role and database named in
# src/HS0910A.ini when missing, and loads db/HS0910A.sql afresh. Run as root.
set -e
cd "$(dirname "$0")/.."
conn=$(sed -n 's/^接続=//p' src/HS0910A.ini)
get() { tr ';' '\n' <<<"$conn" | sed -n "s/^$1=//p"; }
db=$(get Database) user=$(get Username) pass=$(get Password)
# A lock file left by a server of an earlier boot stops the start when its PID is reused.
pg_isready -q -h localhost || { rm -f /var/run/postgresql/.s.PGSQL.*.lock; service postgresql start; }
as_postgres() { runuser -u postgres -- psql -qtA -c "$1"; }
[ "$(as_postgres "SELECT 1 FROM pg_roles WHERE rolname = '$user'")" = 1 ] || as_postgres "CREATE ROLE $user LOGIN PASSWORD '$pass'"
[ "$(as_postgres "SELECT 1 FROM pg_database WHERE datname = '$db'")" = 1 ] || as_postgres "CREATE DATABASE $db OWNER $user"
PGPASSWORD=$pass psql -q -h localhost -U "$user" -d "$db" -v ON_ERROR_STOP=1 -f db/HS0910A.sql
