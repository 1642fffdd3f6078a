#!/bin/sh
# Stand-in for the host program's PostgreSQL server: replaces the database service that the
# installed host application runs on 127.0.0.1:59626 and that 001_NorrotoSsSmartcat connects to.
# Creates (once) a cluster of its own under DATA_FOLDER, starts it listening only on
# 127.0.0.1:59626 with its own unix socket folder, creates the roles scmain and "SPS_MAIN" (the
# Oracle path's user, upper case, with the same tables in a schema of its own) with password
# YOUR_DB_PASSWORD and the database scmain (owner scmain) loaded from schema.sql, writes the
# server's pid to DATA_FOLDER/server.pid and prints it on stdout.
# Rerun-safe: a running server is not started again, an existing database is kept.
#
# Usage: start.sh [DATA_FOLDER]        default: $SMARTCAT_DB_DIR, else /tmp/smartcat-db
#   SMARTCAT_DB_RESET=1  drop database scmain and load schema.sql again
#   PGBIN                PostgreSQL programs (default /usr/lib/postgresql/15/bin)
# As root, the cluster runs as the user postgres (the server refuses root).
set -eu

HERE=$(cd "$(dirname "$0")" && pwd)
BASE=${1:-${SMARTCAT_DB_DIR:-/tmp/smartcat-db}}
PGBIN=${PGBIN:-/usr/lib/postgresql/15/bin}
PORT=59626
PASS=YOUR_DB_PASSWORD

mkdir -p "$BASE"
BASE=$(cd "$BASE" && pwd)
DATA=$BASE/data          # the cluster
RUN=$BASE/run            # unix socket and server log
PIDFILE=$BASE/server.pid

say() { echo "smartcat-db: $*" >&2; }
if [ "$(id -u)" = 0 ]; then
    as_owner() { runuser -u postgres -- "$@"; }
else
    as_owner() { "$@"; }
fi

mkdir -p "$DATA" "$RUN"
if [ "$(id -u)" = 0 ]; then
    chown postgres:postgres "$DATA" "$RUN"
    if ! as_owner test -w "$DATA"; then
        say "user postgres cannot reach $DATA (check the folders above it)"; exit 1
    fi
fi
chmod 700 "$DATA" "$RUN"   # the socket folder is private: local connections are trusted

if [ ! -f "$DATA/PG_VERSION" ]; then
    say "initdb $DATA"
    as_owner "$PGBIN/initdb" -D "$DATA" -U postgres -E UTF8 --locale=C \
        --auth-local=trust --auth-host=scram-sha-256 >"$RUN/initdb.log" 2>&1 \
        || { cat "$RUN/initdb.log" >&2; exit 1; }
    # local socket (private folder) trusted for set-up; TCP only from 127.0.0.1, with password
    printf '%s\n' 'local all all trust' 'host all all 127.0.0.1/32 scram-sha-256' \
        | as_owner tee "$DATA/pg_hba.conf" >/dev/null
    printf '%s\n' '# smartcat-db stand-in' "port = $PORT" "listen_addresses = '127.0.0.1'" \
        "unix_socket_directories = '$RUN'" "password_encryption = scram-sha-256" \
        | as_owner tee -a "$DATA/postgresql.conf" >/dev/null
fi

if as_owner "$PGBIN/pg_ctl" -D "$DATA" status >/dev/null 2>&1; then
    say "already running"
else
    say "starting on 127.0.0.1:$PORT"
    as_owner "$PGBIN/pg_ctl" -D "$DATA" -l "$RUN/server.log" -w -t 60 start >/dev/null \
        || { tail -n 20 "$RUN/server.log" >&2; exit 1; }
fi
PID=$(head -n 1 "$DATA/postmaster.pid")

PSQL="$PGBIN/psql -X -q -v ON_ERROR_STOP=1 -h $RUN -p $PORT"
export PGCLIENTENCODING=UTF8
$PSQL -U postgres -d postgres <<EOF
SET client_min_messages = warning;
DO \$\$ BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'scmain') THEN CREATE ROLE scmain; END IF;
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'SPS_MAIN') THEN CREATE ROLE "SPS_MAIN"; END IF;
END \$\$;
ALTER ROLE scmain LOGIN PASSWORD '$PASS';
ALTER ROLE "SPS_MAIN" LOGIN INHERIT PASSWORD '$PASS';
GRANT scmain TO "SPS_MAIN";
EOF

if [ "${SMARTCAT_DB_RESET:-0}" = 1 ]; then
    say "dropping database scmain"
    $PSQL -U postgres -d postgres -c 'DROP DATABASE IF EXISTS scmain WITH (FORCE)'
fi
if [ -z "$($PSQL -U postgres -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'scmain'")" ]; then
    say "creating database scmain"
    $PSQL -U postgres -d postgres -c "CREATE DATABASE scmain OWNER scmain ENCODING 'UTF8' TEMPLATE template0"
    $PSQL -U scmain -d scmain -1 -f "$HERE/schema.sql"
    # the Oracle side is a database of its own: the same tables in SPS_MAIN's own schema,
    # which comes first in its search_path ("$user")
    $PSQL -U postgres -d scmain -c 'CREATE SCHEMA "SPS_MAIN" AUTHORIZATION "SPS_MAIN"'
    $PSQL -U SPS_MAIN -d scmain -1 -f "$HERE/schema.sql"
fi

echo "$PID" >"$PIDFILE"
echo "$PID"
