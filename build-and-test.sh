#!/usr/bin/env bash
# Builds every part and runs all tests: starts the local mail servers and the SQL Server
# stand-in first and stops them after. Prints "N passed, N failed" last.
set -u
cd "$(dirname "$0")"
state=${EMLP_STATE:-/tmp/emlp-ci}
mkdir -p "$state"
stop() {
  [ -f tests/mail/stop.sh ] && bash tests/mail/stop.sh "$state/mail" >/dev/null 2>&1
  [ -f stubs/SqlServer/stop.sh ] && bash stubs/SqlServer/stop.sh "$state/sql" >/dev/null 2>&1
}
trap stop EXIT

dotnet build EmailProfiler.sln -nologo -v:q || { echo "0 passed, 1 failed"; exit 1; }
[ -f tests/mail/start.sh ] && { bash tests/mail/start.sh "$state/mail" || { echo "0 passed, 1 failed"; exit 1; }; }
[ -f stubs/SqlServer/start.sh ] && { bash stubs/SqlServer/start.sh "$state/sql" 1433 || { echo "0 passed, 1 failed"; exit 1; }; }

passed=0; failed=0
for proj in tests/*/*.vbproj tests/*/*.csproj; do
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
