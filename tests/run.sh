#!/usr/bin/env bash
# Builds every project of XPlica.sln, then runs both xunit projects with xunit.runner.console under
# Mono (under Xvfb, since some tests create forms) and prints the closing line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build XPlica.sln -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# The results file decides: Mono 6.8 now and then aborts while it unloads, after the runner has
# written all its results.
for name in CSharpTests VBTests; do
  rm -f "tests/bin/$name.xml"
  timeout 1800 xvfb-run -a mono "$runner" "tests/bin/$name/$name.dll" -noshadow -xml "tests/bin/$name.xml"
done
python3 - <<'PY'
import xml.etree.ElementTree as ET
passed = failed = 0
for name in ('CSharpTests', 'VBTests'):
    for a in ET.parse(f'tests/bin/{name}.xml').getroot().iter('assembly'):
        passed += int(a.get('passed', 0))
        failed += int(a.get('failed', 0)) + int(a.get('errors', 0))
print(f'{passed} passed, {failed} failed')
raise SystemExit(1 if failed or not passed else 0)
PY
