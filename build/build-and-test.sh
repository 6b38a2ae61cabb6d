#!/usr/bin/env bash
# Builds every part of the suite (DALDATOR.sln) and runs the NUnit tests under Mono (Xvfb when no display).
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build DALDATOR.sln -nologo -v q -clp:NoSummary
root="$(dotnet msbuild tests/DALDATOR.Tests/DALDATOR.Tests.vbproj -nologo -getProperty:NuGetPackageRoot)"
console="${root%/}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
# In-process: the USB manager wizard's AsyncProgress aborts its own pool thread, and the viewers
# leave GDI+ work behind, which Mono's test agent does not always survive when it unloads.
status=0
for suite in DALDATOR.Tests.dll DALDATOR.DeviceManager.Tests.dll; do
  set -- $suite
  run=(env LD_PRELOAD="$PWD/bin/ptyshim.so" mono "$console" "bin/$1" --inprocess --work=bin --result="${1%.dll}.xml" --noheader)
  if [ -z "${DISPLAY:-}" ]; then run=(xvfb-run -a "${run[@]}"); fi
  # The console does not always end once it has saved the results (the suite leaves threads behind
  # that Mono then waits for): a minute after the final results were written, it is stopped, and the
  # results file tells the outcome.
  rm -f "bin/${1%.dll}.xml"
  setsid "${run[@]}" & pid=$!
  while kill -0 $pid 2>/dev/null; do
    if grep -qs '<test-run [^>]*passed=' "bin/${1%.dll}.xml" && [ $(( $(date +%s) - $(stat -c %Y "bin/${1%.dll}.xml") )) -gt 60 ]; then
      echo "nunit3-console has not ended a minute after saving its results: stopped"; kill -9 -- -$pid; break
    fi
    sleep 2
  done
  wait $pid || grep -qs '<test-run [^>]*passed=' "bin/${1%.dll}.xml" || status=1
done
python3 - <<'PY' || status=1
import xml.etree.ElementTree as ET
rs = [ET.parse(f'bin/{n}.xml').getroot() for n in ('DALDATOR.Tests', 'DALDATOR.DeviceManager.Tests')]
n = lambda k: sum(int(r.get(k)) for r in rs)
print(f"{n('passed')} passed, {n('failed')} failed, {n('skipped')} skipped")
raise SystemExit(1 if n('failed') else 0)
PY
exit $status
