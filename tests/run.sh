#!/bin/sh
# Builds DuoBooster and its tests and runs them under Mono with the stand-ins: the web stand-ins, Xvfb, the Czech
# culture, Selenium's selenium-manager from the build output, offline, a data folder of their own ($HOME) and
# tests/hlas first on PATH, which records what espeak-ng is asked to say.
# Prints a closing line "N passed, N failed".
set -e
here=$(cd "$(dirname "$0")/.." && pwd)
"$here/stubs/web/start.sh"
dotnet build "$here/tests/DuoBooster.Tests.vbproj" -v q -nologo -clp:ErrorsOnly
out="$here/tests/bin/Debug/net48"
export PATH="$here/tests/hlas:$PATH" HOME=$(mktemp -d) LANG=cs_CZ.UTF-8 SE_MANAGER_PATH="$out/selenium-manager" SE_OFFLINE=true MONO_IOMAP=all
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472 2>/dev/null || ls -d /root/.nuget/packages/xunit.runner.console/2.9.3/tools/net472)
set +e
xvfb-run -a -s "-screen 0 1920x1080x24" mono "$runner/xunit.console.exe" "$out/DuoBooster.Tests.dll" -noshadow -xml "$HOME/vysledky.xml" "$@"
rc=$?
python3 - "$HOME/vysledky.xml" <<'PY' || rc=1
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
PY
exit $rc
