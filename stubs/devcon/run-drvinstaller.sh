#!/usr/bin/env bash
# Starts DrvInstaller.exe (011) with the devcon and DPInst stand-ins, all under bin/drvinstaller/.
# 018 names its Windows folder by %windir% (INF folder "%windir%\INF") and its tools by the
# current folder: CurDir & "\usb drivers\devcon\<os>\<arch>\devcon.exe" and
# CurDir & "\usb drivers\DPInst_<arch>.exe" (on Linux: w10, x86). On Linux a "\" is part of a file
# name, so each tool is put twice: at that backslash name (the file the wrapper checks, beside the
# current folder) and at the same path with "/" (the file Mono starts). Setup driver packages go in
# bin/drvinstaller/run/usb drivers/<vendor>/ with their driverPackage.txt (read from the current
# folder down); the wizard checks CurDir & "\usb drivers" exists, so that folder name is made too.
# USB adapters are plugged in by writing their keys to Mono's registry, e.g. an FTDI adapter:
#   HKLM\SYSTEM\CurrentControlSet\Enum\USB\VID_0403&PID_6001\<serial>  (DeviceDesc)
#   HKLM\SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_0403+PID_6001+<serial>A\0000
#     (HardwareID = FTDIBUS\COMPORT&VID_0403&PID_6001)
# Usage: stubs/devcon/run-drvinstaller.sh   (after bash build/build-and-test.sh or dotnet build)
set -euo pipefail
root="$(cd "$(dirname "$0")/../.." && pwd)"
base="$root/bin/drvinstaller"
mkdir -p "$base/run/usb drivers/devcon/w10/x86" "$base/run\\usb drivers" "$base/windows\\INF"
for pair in "devcon.exe:usb drivers\\devcon\\w10\\x86\\devcon.exe" "DPInst.exe:usb drivers\\DPInst_x86.exe"; do
  exe="${pair%%:*}"; name="${pair#*:}"
  cp "$root/bin/$exe" "$base/run\\$name"
  cp "$root/bin/$exe" "$base/run/${name//\\//}"
done
cd "$base/run"
export windir="$base/windows"
if [ -n "${DISPLAY:-}" ]; then exec mono "$root/bin/DrvInstaller.exe"
else exec xvfb-run -a mono "$root/bin/DrvInstaller.exe"; fi
