#!/bin/bash
# Stops the SQL Server stand-in that start.sh started with the same <datadir>.
# Usage: stubs/SqlServer/stop.sh <datadir>
data="${1:?usage: stop.sh <datadir>}"
pidfile="$data/server.pid"
[ -f "$pidfile" ] || exit 0
pid="$(cat "$pidfile")"
if kill -0 "$pid" 2>/dev/null; then
  kill "$pid"
  for _ in $(seq 1 20); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
  kill -0 "$pid" 2>/dev/null && kill -9 "$pid"
fi
rm -f "$pidfile"
exit 0
