#!/bin/bash
# Builds and registers the Access ODBC stand-in, builds every project of KrKaAssist.sln and runs
# every test under Mono (forms under Xvfb).
# The last line reads "P passed, F failed"; the exit code is non-zero on a failed build or test.
cd "$(dirname "$0")"
export MONO_IOMAP=all
bash stubs/access-odbc/setup.sh || { echo "0 passed, 1 failed"; exit 1; }
dotnet build KrKaAssist.sln -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: //')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
OUT=$(mktemp)
xvfb-run -a mono "$RUNNER" Tests/bin/Debug/net48/Tests.dll 2>&1 | tee "$OUT"
LINE=$(grep -E "Total: [0-9]+" "$OUT" | tail -1)
TOTAL=$(echo "$LINE" | sed -E 's/.*Total: ([0-9]+).*/\1/')
BAD=$(echo "$LINE" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+).*/\1+\2/')
FAILED=$(( ${BAD:-1} ))
[ -z "$LINE" ] && { TOTAL=0; FAILED=1; }
echo "$(( TOTAL - FAILED )) passed, $FAILED failed"
[ "$FAILED" -eq 0 ]
