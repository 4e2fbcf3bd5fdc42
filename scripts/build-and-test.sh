#!/bin/bash
# Builds every part in the solution and runs all tests under Mono.
# Prints the tests' counts as a closing line "N passed, N failed"; exits non-zero when a build or a test fails.
set -o pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# A native crash ends the process at once (Mono's crash reporter, which this turns off, can hang).
export MONO_DEBUG=no-gdb-backtrace
dotnet build GarroNex.sln -v q -nologo || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/*/tools/net48/xunit.console.exe | tail -1)
total=0; failed=0; skipped=0; rc=0
# The runs share one X server of their own (not a DISPLAY the caller may have set, which may not
# answer yet), started here, waited for until a client connects, and ended on exit.
xfd=$(mktemp); Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$xfd" 2>/dev/null & xpid=$!
trap 'kill $xpid 2>/dev/null; wait $xpid; rm -f "$xfd"' EXIT
for i in $(seq 300); do [ -s "$xfd" ] && break; sleep 0.1; done
[ -s "$xfd" ] || { echo "Xvfb did not start"; exit 1; }
export DISPLAY=:$(head -1 "$xfd")
if command -v xdotool >/dev/null; then
  for i in $(seq 300); do xdotool getdisplaygeometry >/dev/null 2>&1 && break; sleep 0.1; done
fi
# The desktop start tests run in a process of their own: the program's start installs
# application-wide handlers that the other suites must not inherit; the licence check's exit, in another.
start=GarroNex.Tests.Desktop.StartTests; exit=$start.AdminSignsInAndTheLicenceCheckRefusesWithNoKey
for run in "Tests/bin/GarroNex.Tests.dll -noclass $start" "Tests/bin/GarroNex.Tests.dll -class $start -nomethod $exit" \
           "Tests/bin/GarroNex.Tests.dll -method $exit" \
           "Tests/WebTests/bin/GarroNex.WebTests.dll"; do
  set -- $run; dll=$1; shift
  [ -f "$dll" ] || continue
  # libgdiplus can abort in a font's finalizer (a double free in fontconfig), seldom and at no fixed
  # test, and the X server may refuse a connection once: a run that ended before its summary runs once more
  for try in 1 2; do
    out=$(mono "$runner" "$dll" "$@" -noshadow -parallel none 2>&1); r=$?
    echo "$out"
    [ $try = 1 ] && ! echo "$out" | grep -qE "Total: [0-9]+" || break
    echo "(the run ended with code $r before its summary; running it again)"
  done
  line=$(echo "$out" | grep -E "Total: [0-9]+" | tail -1)
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/'); k=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  [ -n "$line" ] || { t=0; f=1; e=0; k=0; }
  total=$((total + t)); failed=$((failed + f + e)); skipped=$((skipped + k))
  [ $r -eq 0 ] || rc=1
done
echo "$((total - failed - skipped)) passed, $failed failed, $skipped skipped"
[ $total -gt 0 ] && [ $failed -eq 0 ] && [ $rc -eq 0 ]
