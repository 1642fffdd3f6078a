#!/bin/sh
# Stops the stand-in database server started by start.sh (replaces shutting down the host
# program's PostgreSQL service): fast shutdown (SIGINT) of the pid in DATA_FOLDER/server.pid,
# waits until it is gone and removes the pid file.
#
# Usage: stop.sh [DATA_FOLDER]         default: $SMARTCAT_DB_DIR, else /tmp/smartcat-db
set -eu

BASE=${1:-${SMARTCAT_DB_DIR:-/tmp/smartcat-db}}
PIDFILE=$BASE/server.pid

if [ ! -f "$PIDFILE" ]; then
    echo "smartcat-db: no $PIDFILE, nothing to stop" >&2; exit 0
fi
PID=$(cat "$PIDFILE")
# only a live postgres process is signalled (guards against a reused pid)
if [ -n "$PID" ] && kill -0 "$PID" 2>/dev/null && grep -q postgres "/proc/$PID/cmdline" 2>/dev/null; then
    kill -INT "$PID"
    i=0
    # gone, or a zombie left for a parent that does not reap
    while [ -n "$(awk '$3 != "Z"' "/proc/$PID/stat" 2>/dev/null)" ]; do
        i=$((i + 1))
        if [ "$i" -gt 300 ]; then echo "smartcat-db: pid $PID still running" >&2; exit 1; fi
        sleep 0.1
    done
    echo "smartcat-db: stopped pid $PID" >&2
else
    echo "smartcat-db: pid $PID not running" >&2
fi
rm -f "$PIDFILE"
