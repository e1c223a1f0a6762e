#!/usr/bin/env bash
# Builds every project of VALVIRIO.sln, then runs each test assembly under Mono (under one Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
if [ "${1:-}" != "--tests-only" ]; then
  dotnet build VALVIRIO.sln -nologo -v:q -clp:ErrorsOnly
  [ -n "${DISPLAY:-}" ] || exec xvfb-run -a -s "-screen 0 1280x1024x24" "$0" --tests-only
fi
export MONO_IOMAP=all
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
passed=0; failed=0; status=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
  # The runner runs from beside the tests, so Application.StartupPath is the folder the data was copied to.
  dir=$(dirname "$dll"); cp -u "$(dirname "$runner")"/* "$dir"/
  # libgdiplus now and then frees a font family twice (GdipDeleteFont, fontconfig): Mono aborts or hangs in its crash
  # report, and the runner prints no summary. Such a run is stopped after 20 minutes and run once more.
  for try in 1 2; do
    rc=0; out=$(cd "$dir" && timeout -s KILL 1200 mono ./xunit.console.exe "$(basename "$dll")" -noshadow -parallel none 2>&1) || rc=1
    echo "$out"
    line=$(echo "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' | tail -1) || true
    [ -z "$line" ] && [ $try = 1 ] && echo "No summary from $dll (the runner crashed or hung): running it again." || break
  done
  [ $rc = 0 ] || status=1
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/'); [ -z "$line" ] || f=$((f + e))
  [ -n "$line" ] || { t=0; f=1; status=1; }
  passed=$((passed + t - f)); failed=$((failed + f))
done
echo "$passed passed, $failed failed"
exit $status
