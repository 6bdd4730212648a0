#!/usr/bin/env bash
# Builds the program, its updater and the tests, then runs the tests under Mono.
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build VREP.slnx -nologo -v q || exit 1
RUNNER=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)
MONO_IOMAP=all mono "$RUNNER" tests/bin/Debug/net48/VREP.Tests.dll -noshadow -xml tests/bin/results.xml | tee tests/bin/results.txt
CODE=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("tests/bin/results.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
raise SystemExit(int(a.get('total')) == 0)
PY
[ $? -eq 0 ] && exit $CODE || exit 1
