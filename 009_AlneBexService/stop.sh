#!/usr/bin/env bash
# Stops the AlneBex service started by start.sh under mono-service (its OnStop runs; modules get up to
# 30 s to stop), then the sign-in stand-in.
data="${ALNEBEX_DATA:-/tmp/alnebex-service}"
for pidfile in "$data/service.lock" "$data/signin.pid"; do
    if [ -f "$pidfile" ]; then
        pid=$(cat "$pidfile")
        kill "$pid" 2>/dev/null
        for _ in $(seq 1 160); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
        rm -f "$pidfile"
    fi
done
