#!/usr/bin/env bash
# Builds everything and runs every test project: the solution's test projects under one test host,
# then TaggingApp's screen tests one test class per host (screens of several classes in one Mono
# test host dead-lock on the WinForms thread). Exits non-zero when any test fails; a test host that
# does not end within its time (timeout kills its whole process group) counts as a failure.
set -uo pipefail
cd "$(dirname "$0")/.."
# One virtual X server for every test host, never reset: with an xvfb-run per host, a closing server
# removes the socket of the next one on the same display number, and a server that resets when its
# last client leaves refuses the next host while it does; either way that host cannot open the display.
[ -n "${MMH_TESTS_XVFB:-}" ] || MMH_TESTS_XVFB=1 exec xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" bash tests/run-all.sh
rc=0
MONO_IOMAP=all timeout -k 20 1200 dotnet test MMH.slnx || { echo "Failed! - solution tests ended with $?"; rc=1; }
dotnet build tests/TaggingApp.Tests || exit 1
for c in $(grep -ho 'Public Class [A-Za-z0-9_]*Tests\b' tests/TaggingApp.Tests/*.vb | awk '{print $3}' | sort -u); do
  timeout -k 20 600 dotnet test tests/TaggingApp.Tests --no-build \
    --filter "FullyQualifiedName~TaggingApp.Tests.$c" ||
    { echo "Failed! - $c ended with $?"; rc=1; }
done
exit $rc
