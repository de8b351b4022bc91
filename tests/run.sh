#!/bin/bash
# Builds every project, then runs the xunit tests under Mono and Xvfb and prints "N passed, N failed".
set -e
cd "$(dirname "$0")/.."
dotnet build K2.slnx -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
# The runner runs from the test folder with the tests' config as its own (binding redirects, settings),
# in one app domain: unloading a second one times out on Mono's finalizers of undisposed forms.
bin=tests/bin/Debug/net48
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/* $bin/
cp $bin/K2Tests.dll.config $bin/xunit.console.exe.config
set +e
rm -f tests/bin/results.xml
timeout 1500 xvfb-run -a -s "-screen 0 1280x1024x24" mono $bin/xunit.console.exe $bin/K2Tests.dll -noshadow -noappdomain -parallel none -xml tests/bin/results.xml "$@"
set -e
python3 - <<'PY'
import xml.etree.ElementTree as ET, sys
try:
    a = ET.parse('tests/bin/results.xml').getroot().find('assembly')
    p, f = int(a.get('passed')), int(a.get('failed')) + int(a.get('errors', 0))
except Exception:
    p, f = 0, 1
print(f'{p} passed, {f} failed')
sys.exit(1 if f or not p else 0)
PY
