#!/usr/bin/env bash
# Builds the site, the SQL Server stand-in and the tests, then runs every test under Mono.
set -u
top=$(cd "$(dirname "$0")/.." && pwd)
for p in src/App.vbproj stubs/SqlServerStandIn.vbproj tests/Tests.vbproj; do
  dotnet build "$top/$p" -nologo -v q || exit 1
done
runner=$(ls "$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')"/xunit.runner.console/2.9.3/tools/net47*/xunit.console.exe | head -n 1)
out=$(mktemp)
(cd "$top/tests/bin" && mono "$runner" Tests.dll -parallel none -noappdomain) 2>&1 | tee "$out"
rc=${PIPESTATUS[0]}
total=$(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$out" | tail -n 1)
rm -f "$out"
set -- $total
[ $# -eq 3 ] || { echo "0 passed, 1 failed"; exit 1; }
echo "tests: $(( $1 - $3 - $2 )) passed, $(( $3 + $2 )) failed"
exit $rc
