#!/usr/bin/env bash
# Builds the program, its updater and the tests, then runs the tests under Mono.
set -o pipefail
cd "$(dirname "$0")/.."
# The run's temporary folder, later also the tests' home, is removed at its end; of the test runner's
# common application data folder under Mono (CESTY.CommonData of the tests), what the run added.
DATA="/usr/share/.NET Foundation"
DATA_BEFORE=$(find "$DATA" 2>/dev/null | sort)
RUN_HOME=$(mktemp -d)
clean() { comm -13 <(echo "$DATA_BEFORE") <(find "$DATA" 2>/dev/null | sort) | xargs -r -d '\n' rm -rf; rm -rf "$RUN_HOME"; }
trap clean EXIT
export TMPDIR=$RUN_HOME
dotnet build VREP.slnx -nologo -v q || exit 1
# The update that the vendor's stand-in offers: the same program built as a newer version.
for P in VREP/src/VREP.vbproj VREP/PelvoVexInstall/PelvoVexInstall.vbproj; do
    dotnet build $P -nologo -v q -p:Version=1.0.0.1 -p:OutputPath="$PWD/bin/update/" >/dev/null || exit 1
done
RUNNER=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)
# The tests have a home of their own (certificate stores, settings, stand-ins' files).
export HOME=$RUN_HOME
unset XDG_DATA_HOME XDG_CONFIG_HOME
# The forms need a display; the data-box and other jobs need the stand-ins, with logins of their own.
# A display counts as running while the process in its lock file lives; else Xvfb takes a free one.
if ! kill -0 "$(cat "/tmp/.X${DISPLAY#:}-lock" 2>/dev/null)" 2>/dev/null; then
    rm -f tests/bin/display
    Xvfb -displayfd 3 -screen 0 1024x768x24 3>tests/bin/display 2>/dev/null &
    XVFB_PID=$!
    until [ -s tests/bin/display ]; do sleep 0.2; done
    export DISPLAY=:$(cat tests/bin/display)
fi
export STUB_PORT=3129 http_proxy=http://127.0.0.1:3129 https_proxy=http://127.0.0.1:3129 no_proxy=127.0.0.1
bash stubs/start.sh --zpmv 12345678:Heslo789c:23457001:12345678 --box vzp01:Vzp12345:i48ae3q:"Všeobecná zdravotní pojišťovna" --box cssz01:Cssz1234:9tsaf6s:"Česká správa sociálního zabezpečení" \
    --update "download=$PWD/bin/update" || exit 1
rm -f tests/bin/results.xml
# Mono may hang or crash after the results are written, finalizing the tray icon: the run ends when
# the results file is there and the runner has had a moment to end by itself.
MONO_IOMAP=all mono "$RUNNER" tests/bin/Debug/net48/VREP.Tests.dll -noshadow -noappdomain -xml tests/bin/results.xml > tests/bin/results.txt 2>&1 &
RUNNER_PID=$!
tail -f tests/bin/results.txt --pid=$RUNNER_PID &
until [ -s tests/bin/results.xml ] || ! kill -0 $RUNNER_PID 2>/dev/null; do sleep 1; done
for i in $(seq 10); do kill -0 $RUNNER_PID 2>/dev/null || break; sleep 1; done
kill $RUNNER_PID 2>/dev/null
sleep 1
pkill -F "$HOME/.local/share/vrep-stubs/stubs-3129.pid" -f Stubs.exe
[ -n "${XVFB_PID:-}" ] && kill $XVFB_PID
python3 - <<'PY'
import os, xml.etree.ElementTree as ET
if not os.path.exists("tests/bin/results.xml"):
    print("0 passed, 1 failed")
    raise SystemExit(1)
a = ET.parse("tests/bin/results.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
raise SystemExit(int(a.get('total')) == 0 or int(a.get('failed')) + int(a.get('errors', 0)) > 0)
PY
