#!/usr/bin/env bash
# Builds, starts the site (start.sh), runs the tests against it and stops it.
set -uo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
bash "$top/scripts/start.sh" || { bash "$top/scripts/stop.sh"; exit 1; }
dotnet test "$top/tests/App.Tests/App.Tests.vbproj" --logger "console;verbosity=normal"
rc=$?
bash "$top/scripts/stop.sh"
exit $rc
