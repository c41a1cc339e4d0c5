#!/usr/bin/env bash
# Starts one program of the profiler for a try, with what it needs: the local mail servers, the
# SQL Server stand-in with the schema (and, for the service, a profile for its e-mail account).
# Usage: bash try.sh service     (the service in the foreground under mono-service)
#        bash try.sh stop        (stops what try.sh started)
set -e
cd "$(dirname "$0")"
state=/tmp/emlp-try
mkdir -p "$state"
case "${1:-}" in
  service)
    bash tests/mail/start.sh >/dev/null
    EMLP_SEED=002_SERVEMAIL/sql/try-profile.sql bash stubs/SqlServer/start.sh "$state/sql"
    dotnet build 002_SERVEMAIL/src/SERVEMAIL.vbproj -nologo -v:q >/dev/null
    bin=$PWD/002_SERVEMAIL/src/bin/Debug/net48
    rm -f "$state/service.lock"
    echo "Service log: $bin/Log. Mail to user1@profiler.test is worked into $state/mails."
    exec mono-service --debug -d:"$bin" -l:"$state/service.lock" SERVEMAIL.exe ;;
  stop)
    [ -f "$state/service.lock" ] && kill "$(cat "$state/service.lock")" 2>/dev/null || true
    bash stubs/SqlServer/stop.sh "$state/sql"
    bash tests/mail/stop.sh ;;
  *) echo "usage: bash try.sh service|stop" >&2; exit 2 ;;
esac
