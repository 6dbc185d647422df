#!/usr/bin/env bash
# Builds everything and runs every test assembly under Mono; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 & xvfb=$!
  export DISPLAY=:97; sleep 2
fi
gcc -shared -fPIC -o stubs/serialboard/libptyioctl.so stubs/serialboard/ptyioctl.c -ldl &&
gcc -shared -fPIC -o stubs/speedfan/libkernel32.so stubs/speedfan/kernel32.c -lrt &&
gcc -shared -fPIC -o stubs/ftdi/libftd2xx.so stubs/ftdi/ftd2xx.c &&
gcc -shared -fPIC -o stubs/gpu/libgpu.so stubs/gpu/gpu.c &&
dotnet build -v q -nologo FanduinaV3.slnx || { echo "0 passed, 1 failed"; exit 1; }
export LD_PRELOAD="$PWD/stubs/serialboard/libptyioctl.so"
export MONO_PATH="$PWD/stubs/wmi/bin/Debug/net48"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0
for dll in */tests/bin/Debug/net48/*.Tests.dll; do
  out=$(cd "$(dirname "$dll")" && timeout 900 mono "$runner" "$(basename "$dll")" -noshadow -parallel none 2>&1)
  echo "$out"
  line=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' <<<"$out" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); continue; fi
  t=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line"); e=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
  f=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
  passed=$((passed + t - f - e)); failed=$((failed + f + e))
done
[ -n "${xvfb:-}" ] && kill "$xvfb"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
