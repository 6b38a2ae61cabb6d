#!/usr/bin/env bash
# Runs DALDATOR.exe against the stand-in UPP pyrometer (upp_stub.py), both inside a private
# network namespace with only loopback up, so the program's network discovery (a UDP broadcast
# to the host's networks) cannot leave the machine. The stand-in serves TCP 127.0.0.1:2000,
# answers the discovery on UDP 6601, and serves a serial pty linked as /dev/ttyUSB90 (Mono lists
# /dev/ttyUSB*); ptyshim.so lets Mono's SerialPort open that pty. Needs root (unshare, /dev).
# Usage: sudo stubs/upp/run-with-standin.sh [extra upp_stub.py options, e.g. --pi6000]
set -euo pipefail
root="$(cd "$(dirname "$0")/../.." && pwd)"
gcc -shared -fPIC -o "$root/bin/ptyshim.so" "$root/stubs/upp/ptyshim.c" -ldl
exec unshare -n env ROOT="$root" STUB_ARGS="$*" bash -c '
  set -e
  ip link set lo up
  python3 "$ROOT/stubs/upp/upp_stub.py" --tcp 2000 --udp --pty /dev/ttyUSB90 $STUB_ARGS &
  stub=$!
  trap "kill $stub; rm -f /dev/ttyUSB90" EXIT
  sleep 1
  cd "$ROOT/bin"
  if [ -n "${DISPLAY:-}" ]; then LD_PRELOAD="$ROOT/bin/ptyshim.so" mono DALDATOR.exe
  else LD_PRELOAD="$ROOT/bin/ptyshim.so" xvfb-run -a mono DALDATOR.exe; fi
'
