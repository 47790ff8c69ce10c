#!/usr/bin/env bash
# Builds everything and runs all tests under Mono; exits non-zero when the build or a test fails.
set -eu
cd "$(dirname "$0")/.."
dotnet build Backend.sln -nologo -v q
export MONO_IOMAP=all
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
mono "$runner" tests/bin/VbTests/VbTests.dll tests/bin/CsTests/CsTests.dll -noappdomain -parallel none -xml tests/bin/results.xml
rc=$?
set -e
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse("tests/bin/results.xml").getroot()
t = lambda k: sum(int(a.get(k, 0)) for a in r.iter("assembly"))
print(f"{t('passed')} passed, {t('failed') + t('errors')} failed, {t('skipped')} skipped")
PY
exit $rc
