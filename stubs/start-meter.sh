#!/usr/bin/env bash
# Starts the meter stand-in (stubs/MeterStandIn) after building it and the native stand-ins.
# Example: stubs/start-meter.sh --model 4243 --com 7 --dir 002_Teldalor/src/bin/Debug/net48 \
#            --bg 2024-05-01T08:00,120,1 --bg 2024-05-01T08:00,95,3
# Arguments are MeterStandIn's (run without arguments for the list).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
make -s -C "$here/native" >/dev/null
dotnet build "$here/MeterStandIn" -nologo -v q -o "$here/MeterStandIn/bin/out" >/dev/null
exec dotnet "$here/MeterStandIn/bin/out/MeterStandIn.dll" "$@"
