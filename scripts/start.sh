#!/usr/bin/env bash
# Starts Teldalor under Mono, in a virtual X display when there is none. Builds it first if needed.
set -euo pipefail
cd "$(dirname "$0")/.."
bin=002_Teldalor/src/bin/Debug/net48
[ -f "$bin/Teldalor.exe" ] || dotnet build Teldalor.slnx -nologo -v q
export MONO_IOMAP=all
# Lets Mono's SerialPort open the meter stand-in's pseudo-terminal (stubs/native/ptyioctl.c).
export LD_PRELOAD="$PWD/stubs/native/libptyioctl.so"
cd "$bin"
if [ -n "${DISPLAY:-}" ]; then exec mono Teldalor.exe; else exec xvfb-run -a mono Teldalor.exe; fi
