#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb; prints "N passed, N failed".
set -eu
cd "$(dirname "$0")"
dotnet build 002_ZalneZa/ZalneZaTests/ZalneZaTests.vbproj -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
out=002_ZalneZa/ZalneZaTests/bin/Debug/net48
rm -f "$out/results.xml"
set +e
timeout 1200 xvfb-run -a mono "$runner" "$out/ZalneZaTests.dll" -noshadow -parallel none -xml "$out/results.xml"
rc=$?
set -e
python3 - "$out/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
exit $rc
