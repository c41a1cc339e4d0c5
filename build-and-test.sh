#!/usr/bin/env bash
# Builds every part and runs all tests: starts the local mail servers and the SQL Server
# stand-in first and stops them after. Prints "N passed, N failed" last.
set -u
cd "$(dirname "$0")"
state=${EMLP_STATE:-/tmp/emlp-ci}
mkdir -p "$state"
started=""
listening() { grep -qi ":$(printf '%04X' "$1") 00000000:0000 0A" /proc/net/tcp; }
stop() {
  case "$started" in *mail*) bash tests/mail/stop.sh "$state/mail" >/dev/null 2>&1;; esac
  case "$started" in *sql*) bash stubs/SqlServer/stop.sh "$state/sql" >/dev/null 2>&1;; esac
}
trap stop EXIT

dotnet build EmailProfiler.sln -nologo -v:q || { echo "0 passed, 1 failed"; exit 1; }
# Servers already running here (a developer's) are used as they are and left running.
if ! listening 143; then
  started="$started mail"; bash tests/mail/start.sh "$state/mail" >/dev/null || { echo "0 passed, 1 failed"; exit 1; }
fi
if [ -f stubs/SqlServer/start.sh ] && ! listening 1433; then
  started="$started sql"; bash stubs/SqlServer/start.sh "$state/sql" 1433 || { echo "0 passed, 1 failed"; exit 1; }
fi

passed=0; failed=0
for proj in $(dotnet sln EmailProfiler.sln list | grep -E "^tests/.*proj$"); do
  [ -f "$proj" ] || continue
  out=$(xvfb-run -a dotnet test "$proj" --no-build -nologo 2>&1); rc=$?
  echo "$out" | grep -E "^\s*(Passed|Failed)!|\[FAIL\]|Error Message|error" | head -60
  line=$(echo "$out" | grep -E "(Passed|Failed)! +- +Failed: +[0-9]+, Passed: +[0-9]+" | tail -1)
  if [ -n "$line" ]; then
    f=$(echo "$line" | sed -E 's/.*Failed: +([0-9]+),.*/\1/'); p=$(echo "$line" | sed -E 's/.*Passed: +([0-9]+),.*/\1/')
    passed=$((passed + p)); failed=$((failed + f))
    [ $rc -ne 0 ] && [ "$f" -eq 0 ] && failed=$((failed + 1))
  else
    echo "$out" | tail -30; echo "no test summary from $proj"; failed=$((failed + 1))
  fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
