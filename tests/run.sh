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
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472"
export PATH="$here/tests/hlas:$PATH" HOME=$(mktemp -d) LANG=cs_CZ.UTF-8 SE_MANAGER_PATH="$out/selenium-manager" SE_OFFLINE=true MONO_IOMAP=all
set +e
test="xvfb-run -a -s \"-screen 0 1920x1080x24\" mono $runner/xunit.console.exe $out/DuoBooster.Tests.dll -noshadow"
eval "$test -notrait Cas=faketime -xml $HOME/vysledky1.xml $*"; rc=$?
# The tests of the hour (Trait Cas=faketime) run at 04:00 and at 10:00 of tomorrow under Debian's faketime.
for hodina in 04 10; do
    eval "faketime -f \"@$(date -d tomorrow +%Y-%m-%d) $hodina:00:30\" $test -trait Cas=faketime -xml $HOME/vysledky$hodina.xml $*" || rc=1
done
python3 - "$HOME"/vysledky*.xml <<'PY' || rc=1
import sys, xml.etree.ElementTree as ET
a = [x for f in sys.argv[1:] for x in ET.parse(f).getroot().findall("assembly")]
print(f"{sum(int(x.get('passed') or 0) for x in a)} passed, {sum(int(x.get('failed') or 0) + int(x.get('errors') or 0) for x in a)} failed")
PY
exit $rc
