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
for tests in ${*:-003_SyreLix/tests/bin/Debug/net48/SyreLix.Tests.dll 001_QSBReadMultipleVB2010/tests/bin/Debug/net48/QSBReadMultipleVB2010.Tests.dll}; do
  cp "$runner"/* "$(dirname "$tests")"
  timeout -k 10 300 xvfb-run -a mono "$(dirname "$tests")/xunit.console.exe" "$tests" -noshadow ||
    { echo "test.sh: $tests failed, crashed or ran over its time limit (exit $?)"; exit 1; }
done
