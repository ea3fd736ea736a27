#!/usr/bin/env bash
# Stops the licence/update/error-report stand-in started by start.sh.
data="${LICENSE_STANDIN_DATA:-/tmp/license-standin}"
if [ -f "$data/standin.pid" ]; then
    pid=$(cat "$data/standin.pid")
    kill "$pid" 2>/dev/null
    for _ in $(seq 1 40); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
    rm -f "$data/standin.pid"
fi
