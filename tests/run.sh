#!/usr/bin/env bash
# Builds the program and its tests, starts the SQL Server stand-in on a port of its own with a new
# database made from db/OrderPicking.sql, and runs the tests under Mono with xunit's console runner.
# The forms need an X display: run it under the user's display or Xvfb (DISPLAY set).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/OrderPickingManager.Tests.vbproj -c Release -v q -nologo
dotnet build stubs/SqlServer/SqlServer.vbproj -c Release -v q -nologo

work=$(mktemp -d)
mono stubs/SqlServer/bin/Release/net48/SqlServer.exe --data "$work/sql" --port 14330 --name localhost,14330 --login opm:OrderPicking1 \
  --init OrderPicking=db/OrderPicking.sql > "$work/sql.log" 2>&1 &
server=$!
trap 'kill $server 2> /dev/null; rm -rf "$work"' EXIT
for i in $(seq 50); do grep -q listening "$work/sql.log" && break; sleep 0.2; done

out=tests/bin/Release/net48
cp "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/* $out/
# The tests run in the runner's own app domain (Mono hangs unloading a domain that showed forms),
# so the runner reads the tests' settings.
cp $out/OrderPickingManager.Tests.dll.config $out/xunit.console.exe.config
# Mono's file dialog opens the last folder it kept under HOME, else the Desktop folder, and stops to
# tell when that folder does not exist: both are the run's own.
export HOME="$work" XDG_DESKTOP_DIR="$work" OPM_DEVICE="$work/device" XDG_DATA_HOME="$work/data" MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
# The runner's own exit code is not used: Mono can crash finalizing a tray icon as it exits, after
# the summary is written. The summary decides.
timeout 900 mono $out/xunit.console.exe $out/OrderPickingManager.Tests.dll -noshadow -parallel none -appdomains denied | tee "$work/tests.log" || true
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' "$work/tests.log")
awk -F'[:,] *' '{ print "Tests: " $2 - $4 - $6 " passed, " $4 + $6 " failed" }' <<< "$summary"
grep -q 'Errors: 0, Failed: 0' <<< "$summary"
