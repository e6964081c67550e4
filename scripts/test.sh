#!/usr/bin/env bash
# Builds everything and runs every test: the C# library's tests with dotnet test (net10.0) and the
# program's tests with xunit's console runner under Mono (net48) in a virtual X display.
# Prints a closing line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Teldalor.slnx -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
out=$(mktemp -d)
dotnet test tests/TeldaLor.PcLink.Tests --no-build -nologo --logger "trx;LogFileName=$out/lib.trx" || true
bin=tests/Teldalor.Tests/bin/Debug/net48
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$bin/"
# The pty helper lets Mono's SerialPort open the meter stand-in's port (stubs/native/ptyioctl.c).
(export LD_PRELOAD="$PWD/stubs/native/libptyioctl.so"; cd "$bin" && xvfb-run -a mono xunit.console.exe Teldalor.Tests.dll -noshadow -xml "$out/app.xml") || true
python3 - "$out" <<'PY'
import sys, os, xml.etree.ElementTree as E
d = sys.argv[1]; p = f = 0
if os.path.exists(f"{d}/lib.trx"):
    c = E.parse(f"{d}/lib.trx").getroot().find(".//{*}Counters")
    p += int(c.get("passed")); f += int(c.get("total")) - int(c.get("passed"))
else:
    f += 1; print("no result from the library's tests")
if os.path.exists(f"{d}/app.xml"):
    for a in E.parse(f"{d}/app.xml").getroot().iter("assembly"):
        p += int(a.get("passed")); f += int(a.get("failed")) + int(a.get("errors", "0"))
else:
    f += 1; print("no result from the program's tests")
print(f"{p} passed, {f} failed")
sys.exit(1 if f or not p else 0)
PY
