#!/usr/bin/env bash
# Builds the whole suite and runs every test project (0*/Tests) under Mono with xunit's console
# runner; prints "N passed, N failed". Needs PostgreSQL 15, nginx, fastcgi-mono-server4 and Xvfb.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all PATH="$PATH:/usr/sbin:/sbin"
pg_lsclusters -h 2>/dev/null | grep -q online || pg_ctlcluster 15 main start
if [ -z "${DISPLAY:-}" ]; then
  pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & sleep 1; }
  export DISPLAY=:99
fi
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe 2>/dev/null)
passed=0; failed=0; status=0
for proj in 0*/src/*.??proj 0*/Tests/*.??proj; do
  dotnet build -c Release -v q -nologo "$proj" > /tmp/build.log 2>&1 || { cat /tmp/build.log; echo "build failed: $proj"; status=1; }
done
runner=${runner:-$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)}
for proj in 0*/Tests/*.??proj; do
  name=$(basename "${proj%.*}")
  dll=$(dirname "$proj")/bin/Release/net48/$name.dll
  [ -f "$dll" ] || { failed=$((failed + 1)); status=1; continue; }
  out=$(mono "$runner" "$dll" -nologo -noappdomain -parallel none 2>&1); echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); status=1; continue; fi
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); s=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  passed=$((passed + t - f - s)); failed=$((failed + f + e))
done
[ "$failed" -eq 0 ] || status=1
echo "$passed passed, $failed failed"
exit $status
