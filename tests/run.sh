#!/usr/bin/env bash
# Builds the solution and runs the tests under Mono in a virtual display; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build FatturaPA.sln -nologo -v q || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
home=$(mktemp -d)
# the tests that start FatturaPA lay its tmp.mdb template (Mono's CommonApplicationData) anew from Tmp.sql
rm -f /usr/share/ZallaFen/FatturaPA/tmp.mdb
out=$(mktemp)
HOME=$home MONO_IOMAP=all timeout 3000 xvfb-run -a mono "$runner" tests/bin/Debug/Tests.dll -noshadow -xml "$out" 2>&1 | grep -v '^\s*$'
python3 - "$out" <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse(sys.argv[1]).getroot().find('assembly')
    t, f, e = int(a.get('total')), int(a.get('failed')), int(a.get('errors') or 0)
    s = int(a.get('skipped'))
    print(f"{t - f - s} passed, {f + e} failed" + (f", {s} skipped" if s else ""))
    sys.exit(1 if f + e or t == 0 else 0)
except Exception as x:
    print("0 passed, 1 failed"); sys.exit(1)
PY
