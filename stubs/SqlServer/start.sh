#!/bin/bash
# Starts the SQL Server stand-in in the background: fresh databases DD_ECM and IDB from the
# schema scripts, data files and server.log in <datadir>, its pid in <datadir>/server.pid.
# Usage: stubs/SqlServer/start.sh <datadir> [port]   (port 1433 when not given)
# EMLP_SEED: a further script (or comma-separated scripts) run into DD_ECM after the schema.
set -e
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
root="$(cd "$here/../.." && pwd)"
data="${1:?usage: start.sh <datadir> [port]}"
port="${2:-1433}"
mkdir -p "$data"
data="$(cd "$data" && pwd)"
dll="$here/bin/Release/net10.0/SqlServer.dll"

if [ ! -f "$dll" ] || [ -n "$(find "$here/Program.cs" "$here/SqlServer.csproj" -newer "$dll")" ]; then
  if ! dotnet build "$here/SqlServer.csproj" -c Release -nologo -v q > "$data/build.log" 2>&1; then
    cat "$data/build.log" >&2
    exit 1
  fi
fi

"$here/stop.sh" "$data"
nohup dotnet "$dll" --port "$port" --data "$data" \
  --init "DD_ECM=$root/010_EMLProfiler/sql/EMLProfiler.sql${EMLP_SEED:+,$EMLP_SEED}" \
  --init "IDB=$root/004_brariRa/sql/IDB.sql" > "$data/server.log" 2>&1 < /dev/null &
echo $! > "$data/server.pid"

for _ in $(seq 1 120); do
  if ! kill -0 "$(cat "$data/server.pid")" 2>/dev/null; then
    echo "SQL Server stand-in did not start:" >&2
    cat "$data/server.log" >&2
    exit 1
  fi
  if (echo > "/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    echo "SQL Server stand-in listening on 127.0.0.1:$port (data $data)"
    exit 0
  fi
  sleep 0.5
done
echo "SQL Server stand-in: port $port not open after 60 s" >&2
exit 1
