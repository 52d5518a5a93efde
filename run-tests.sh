#!/usr/bin/env bash
# Builds everything (stand-ins, plug-in with its catalog, tests) and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Velvavex.slnx -nologo -v q
export MONO_IOMAP=all
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net47*/xunit.console.exe | head -n 1)
result=$(mktemp)
set +e
xvfb-run -a mono "$runner" tests/PlugInTests/bin/Debug/net48/PlugInTests.dll -noappdomain -xml "$result"
code=$?
set -e
python3 - "$result" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(f"{int(a.get('passed'))} passed, {int(a.get('failed'))} failed, {int(a.get('skipped'))} skipped")
PY
exit $code
