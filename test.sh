#!/usr/bin/env bash
# Builds every part and runs all tests under Mono and Xvfb, with the stand-ins' pty library
# preloaded. The xunit console runner runs from each test output folder, so that
# Application.StartupPath is the folder that holds the USD*.dll device types. Each runner has a
# time limit well above its normal run (under a minute), so that a crashed or hung one fails.
set -eu
cd "$(dirname "$0")"
gcc -shared -fPIC -o stubs/ptyshim.so stubs/ptyshim.c -ldl
dotnet build SyreLix.slnx -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48"
export LD_PRELOAD="$PWD/stubs/ptyshim.so" MONO_IOMAP=all
set -o pipefail
log=$(mktemp)
trap 'rm -f "$log"' EXIT
for tests in ${*:-003_SyreLix/tests/bin/Debug/net48/SyreLix.Tests.dll 001_QSBReadMultipleVB2010/tests/bin/Debug/net48/QSBReadMultipleVB2010.Tests.dll}; do
  cp "$runner"/* "$(dirname "$tests")"
  # Mono now and then crashes in its own runtime (as when it unloads the tests' domain at the
  # end) and prints its native crash report; a runner that failed for that alone runs again, up
  # to three times in all. Xvfb runs with -noreset: a server that resets whenever its last client
  # has gone drops a connection made during the reset, and Mono then cannot open the display.
  for try in 1 2 3; do
    status=0
    timeout -k 10 300 xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" mono "$(dirname "$tests")/xunit.console.exe" "$tests" -noshadow 2>&1 |
      tee "$log" || status=$?
    [ "$status" != 0 ] && grep -q "Native Crash Reporting" "$log" || break
    echo "test.sh: Mono crashed; running $tests again"
  done
  [ "$status" = 0 ] || { echo "test.sh: $tests failed, crashed or ran over its time limit (exit $status)"; exit 1; }
done
