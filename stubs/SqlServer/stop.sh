#!/usr/bin/env bash
# Stops the SQL Server stand-in and its private MariaDB started by start.sh.
data="${STANDIN_DATA:-/tmp/sqlserver-standin}"
for pidfile in "$data/standin.pid" "$data/mariadb.pid"; do
    if [ -f "$pidfile" ]; then
        pid=$(cat "$pidfile")
        kill "$pid" 2>/dev/null
        for _ in $(seq 1 40); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
        rm -f "$pidfile"
    fi
done
