#!/usr/bin/env bash
# Builds every part of the suite (DALDATOR.sln) and runs the NUnit tests under Mono (Xvfb when no display).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build DALDATOR.sln -nologo -v q -clp:NoSummary
root="$(dotnet msbuild tests/DALDATOR.Tests/DALDATOR.Tests.vbproj -nologo -getProperty:NuGetPackageRoot)"
console="${root%/}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
# In-process and in the console's own domain (--domain=None, MONO_PATH finds the suite's assemblies):
# the USB manager wizard's AsyncProgress aborts its own pool thread, and the viewers and demo replays
# leave pool threads and GDI+ work behind; Mono's test agent, and then the unload of a test domain,
# did not always survive them (the console hung after the run).
status=0
for suite in DALDATOR.Tests.dll DALDATOR.DeviceManager.Tests.dll; do
  set -- $suite
  run=(env LD_PRELOAD="$PWD/bin/ptyshim.so" MONO_PATH="$PWD/bin" mono "$console" "bin/$1" --inprocess --domain=None --work=bin --result="${1%.dll}.xml" --noheader)
  if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
  "${run[@]}" || status=$?
done
python3 - <<'PY'
import xml.etree.ElementTree as ET
rs = [ET.parse(f'bin/{n}.xml').getroot() for n in ('DALDATOR.Tests', 'DALDATOR.DeviceManager.Tests')]
n = lambda k: sum(int(r.get(k)) for r in rs)
print(f"{n('passed')} passed, {n('failed')} failed, {n('skipped')} skipped")
PY
exit $status
