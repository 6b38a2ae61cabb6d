#!/usr/bin/env bash
# Builds every part of the suite (DALDATOR.sln) and runs the NUnit tests under Mono (Xvfb when no display).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build DALDATOR.sln -nologo -v q -clp:NoSummary
root="$(dotnet msbuild tests/DALDATOR.Tests/DALDATOR.Tests.vbproj -nologo -getProperty:NuGetPackageRoot)"
console="${root%/}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
run=(env LD_PRELOAD="$PWD/bin/ptyshim.so" mono "$console" bin/DALDATOR.Tests.dll bin/DALDATOR.DeviceManager.Tests.dll --work=bin --noheader)
if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
status=0
"${run[@]}" || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse('bin/TestResult.xml').getroot()
print(f"{r.get('passed')} passed, {r.get('failed')} failed, {r.get('skipped')} skipped")
PY
exit $status
