#!/usr/bin/env bash
# Starts one program of the profiler for a try, with what it needs: the SQL Server stand-in with
# the schema, and for the service and the configuration program the local mail servers and a
# profile for e-mail account 1 (002_SERVEMAIL/sql/try-profile.sql).
# Usage: bash try.sh service|config|brariRa      bash try.sh stop   (stops what try.sh started)
set -e
cd "$(dirname "$0")"
state=/tmp/emlp-try
mkdir -p "$state"
run() { # project folder, project name, program
  dotnet build "$1/src/$2.vbproj" -nologo -v:q >/dev/null
  bin=$PWD/$1/src/bin/Debug/net48
}
case "${1:-}" in
  service)
    bash tests/mail/start.sh >/dev/null
    EMLP_SEED=002_SERVEMAIL/sql/try-profile.sql bash stubs/SqlServer/start.sh "$state/sql"
    run 002_SERVEMAIL SERVEMAIL
    rm -f "$state/service.lock"
    echo "Service log: $bin/Log. Mail to user1@profiler.test is worked into $state/mails."
    exec mono-service --debug -d:"$bin" -l:"$state/service.lock" SERVEMAIL.exe ;;
  config)
    bash tests/mail/start.sh >/dev/null
    EMLP_SEED=002_SERVEMAIL/sql/try-profile.sql bash stubs/SqlServer/start.sh "$state/sql"
    run 003_CONFIGAPP CONFIGAPP
    mkdir -p "$state/tmp"
    exec env TMPDIR="$state/tmp" xvfb-run -a -s "-screen 0 1280x900x24" mono "$bin/CONFIGAPP.exe" ;;
  brariRa)
    bash stubs/SqlServer/start.sh "$state/sql"
    run 004_brariRa brariRa
    exec xvfb-run -a -s "-screen 0 1024x768x24" mono "$bin/brariRa.exe" ;;
  stop)
    [ -f "$state/service.lock" ] && kill "$(cat "$state/service.lock")" 2>/dev/null || true
    bash stubs/SqlServer/stop.sh "$state/sql"
    bash tests/mail/stop.sh ;;
  *) echo "usage: bash try.sh service|config|brariRa|stop" >&2; exit 2 ;;
esac
