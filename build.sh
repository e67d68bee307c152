#!/usr/bin/env bash
# Builds every part (src/), the examples and the tests.
#   ./build.sh         build
#   ./build.sh test    build, then run all tests under Mono in an Xvfb display
set -euo pipefail
cd "$(dirname "$0")"
projects="tests/Jalnoto.Tests.VB/Jalnoto.Tests.VB.vbproj tests/Jalnoto.Tests.CS/Jalnoto.Tests.CS.csproj $(ls src/*/*.??proj)"
for e in examples/*/; do [ -d "$e" ] && projects="$projects $(ls $e*.??proj)"; done
for p in $projects; do dotnet build "$p" -nologo -v q -clp:ErrorsOnly; done
[ "${1:-}" = test ] || exit 0

export MONO_IOMAP=all
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
mkdir -p out
status=0
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/vb/Jalnoto.Tests.VB.dll tests/bin/cs/Jalnoto.Tests.CS.dll \
  -noshadow -parallel none -xml out/tests.xml || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse("out/tests.xml").getroot()
total = sum(int(a.get("total", 0)) for a in r.iter("assembly"))
failed = sum(int(a.get("failed", 0)) + int(a.get("errors", 0)) for a in r.iter("assembly"))
skipped = sum(int(a.get("skipped", 0)) for a in r.iter("assembly"))
print(f"{total - failed - skipped} passed, {failed} failed, {skipped} skipped")
PY
exit $status
