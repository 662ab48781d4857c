#!/bin/sh
# Builds DuoBooster and starts it with its stand-ins: the web stand-ins (stubs/web/start.sh), Xvfb when there is
# no display, the Czech culture, and Selenium's linux selenium-manager from the build output, offline.
set -e
here=$(cd "$(dirname "$0")" && pwd)
"$here/stubs/web/start.sh"
dotnet build "$here/src/DuoBooster.vbproj" -v q -nologo >/dev/null
out="$here/src/bin/Debug/net48"
export LANG=cs_CZ.UTF-8 SE_MANAGER_PATH="$out/selenium-manager" SE_OFFLINE=true MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then exec xvfb-run -a -s "-screen 0 1920x1080x24" mono "$out/DuoBooster.exe"; fi
exec mono "$out/DuoBooster.exe"
