#!/usr/bin/env bash
# Builds Smartcat.sln and runs the tests under Mono and Xvfb on a clean clone.
# Installs what a new Debian machine lacks, prints "N passed, N failed" from xunit's XML result
# and exits non-zero on a build error or a failed test.
set -u
cd "$(dirname "$0")"
root=$(pwd)

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${need[@]}" || exit 1
fi

dotnet build Smartcat.sln -c Release -nologo -v q || exit 1

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
runner="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
results="$root/results.xml"
rm -f "$results"
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/Smartcat.Tests/bin/Release/net48/Smartcat.Tests.dll -nologo -noshadow -xml "$results"
rc=$?

[ -f "$results" ] || { echo "0 passed, 1 failed"; exit 1; }
python3 - "$results" <<'PY'
import sys, xml.etree.ElementTree as E
a = list(E.parse(sys.argv[1]).getroot().iter('assembly'))
n = lambda k: sum(int(x.get(k, 0)) for x in a)
print(f"{n('passed')} passed, {n('failed') + n('errors')} failed, {n('skipped')} skipped")
PY
exit $rc
