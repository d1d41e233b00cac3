#!/usr/bin/env bash
# Builds the whole suite, starts the stand-ins that the tests need, and runs all tests under Mono.
# Its last test line is "N passed, N failed".
set -u
cd "$(dirname "$0")"
ROOT=$(pwd)
export MONO_IOMAP=all
dotnet build Obberen.slnx -nologo -v q 2>&1 | grep -E "error|Warn|Build succeeded" | grep -v "warning" ; rc=${PIPESTATUS[0]}
if [ "$rc" -ne 0 ]; then echo "build failed"; echo "0 passed, 1 failed"; exit 1; fi

PIDS=()
cleanup() { for p in "${PIDS[@]}"; do kill "$p" 2>/dev/null; done; }
trap cleanup EXIT
# A display of the tests' own, on the first free number.
XFD=$(mktemp)
Xvfb -displayfd 4 -screen 0 1280x1024x24 4>"$XFD" >/dev/null 2>&1 & PIDS+=($!)
for i in $(seq 50); do [ -s "$XFD" ] && break; sleep 0.1; done
export DISPLAY=:$(head -1 "$XFD")
# STAND-INS (each started on this machine only, with a fresh data folder)
export OBBEREN_SQL_DATA=$(mktemp -d); mono bin/SqlServerStandIn.exe 1433 "$OBBEREN_SQL_DATA" >"$OBBEREN_SQL_DATA.log" 2>&1 & PIDS+=($!)
export OBBEREN_WEBSERVICES_DATA=$(mktemp -d); cp -r stubs/WebServices/data/. "$OBBEREN_WEBSERVICES_DATA"; mono bin/WebServiceStandIn.exe 8731 "$OBBEREN_WEBSERVICES_DATA" >"$OBBEREN_WEBSERVICES_DATA.log" 2>&1 & PIDS+=($!)
# Wait until both listen.
for port in 1433 8731; do
  for i in $(seq 100); do (exec 5<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done

PKGS=$(dotnet nuget locals global-packages -l | sed "s/^global-packages: //")
RUNNER="$PKGS/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# Mono keeps the file dialogs' last folder in $HOME/.mono; a folder that is gone makes them hang, so the tests get a fresh home.
export HOME=$(mktemp -d)
OUT=$(mktemp)
mono "$RUNNER" bin/tests/Tests.dll -noshadow "$@" 2>&1 | grep --line-buffered -v "^ALSA lib" | tee "$OUT"
line=$(grep -E "=== TEST EXECUTION SUMMARY ===" -A 5 "$OUT" | grep -E "Total: " | tail -1)
total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
skipped=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
if [ -z "$line" ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" -eq 0 ]
