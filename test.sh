#!/bin/bash
# The build-and-test command: builds everything, starts the site with the test-only caller page, runs every test
# assembly under Mono's xunit console (one test at a time: they share the database), stops what it started.
cd "$(dirname "$0")"
. "${SETTINGS:-./settings.env}"
./build.sh || exit 1
cp tests/site/*.aspx "$SITE_DIR"/
# The desktop processing program is not running during tests: queued events stay in sisEventos for the tests to read.
sed -i 's|key="ProcessadorEventos" value="[^"]*"|key="ProcessadorEventos" value=""|' "$SITE_DIR"/web.config
# Library tests run in-process with the site's settings.
cp "$SITE_DIR"/web.config tests/Vb.Tests/bin/Debug/Vb.Tests.dll.config
./start.sh stop >/dev/null 2>&1
stubs/database.sh fresh
./start.sh || { ./start.sh stop; exit 1; }
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
status=0
: > "$RUN_DIR"/tests.log
for t in tests/Vb.Tests tests/Cs.Tests; do
  name=$(basename "$t")
  ls "$t"/*.vb "$t"/*.cs 2>/dev/null | grep -q . || continue
  MONO_IOMAP=all mono "$runner" "$t/bin/Debug/$name.dll" -parallel none -noshadow "$@" | tee -a "$RUN_DIR"/tests.log
  [ "${PIPESTATUS[0]}" = 0 ] || status=1
done
./start.sh stop >/dev/null 2>&1
awk '/Total:/ { gsub(",", ""); t += $3; f += $5 + $7; s += $9 } END { print t - f - s " passed, " f " failed, " s " skipped" }' "$RUN_DIR"/tests.log
exit $status
