#!/usr/bin/env bash
# Builds and starts the tray program under Mono on an Xvfb display with a system tray, with the
# stand-in servers of stubs/ as its internet (http_proxy, https_proxy).
#   ./start.sh                          the program (bin/Vrep.exe)
#   UPDATE_VERSION=1.0.0.1 ./start.sh   the program, with the vendor's stand-in offering an update:
#                                       the same build with that version (bin/update/)
#   ./start.sh install [STATUS_FILE]    the updater, as frmMain_FormClosed starts it: beside
#                                       Vrep.exe, with "exe path,status file" (default Install.XML)
cd "$(dirname "$0")"
mkdir -p "$HOME/.config/.mono/certs/My"   # Mono's user store My, which frmMain_Load opens as existing
dotnet build VREP.slnx -nologo -v q || exit 1
UPDATE=()
if [ -n "${UPDATE_VERSION:-}" ]; then
    for P in VREP/src/VREP.vbproj VREP/PelvoVexInstall/PelvoVexInstall.vbproj; do
        dotnet build $P -nologo -v q -p:Version=$UPDATE_VERSION -p:OutputPath="$PWD/bin/update/" || exit 1
    done
    UPDATE=(--update "download=$PWD/bin/update")
fi
bash stubs/start.sh "${UPDATE[@]}" || exit 1
export DISPLAY=${DISPLAY:-:5} MONO_IOMAP=all http_proxy=http://127.0.0.1:${STUB_PORT:-3128} https_proxy=http://127.0.0.1:${STUB_PORT:-3128}
if ! kill -0 "$(cat "/tmp/.X${DISPLAY#:}-lock" 2>/dev/null)" 2>/dev/null; then
    Xvfb "$DISPLAY" -screen 0 1024x768x24 >/dev/null 2>&1 &
    sleep 1
    trayer --edge bottom --align right --widthtype pixel --width 100 --height 24 >/dev/null 2>&1 &
fi
if [ "${1:-}" = install ]; then
    cp bin/PelvoVexInstall/PelvoVexInstall.exe bin/
    exec mono bin/PelvoVexInstall.exe "$PWD/bin/Vrep.exe,${2:-Install.XML}"
fi
exec mono bin/Vrep.exe
