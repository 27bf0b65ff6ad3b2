#!/usr/bin/env bash
# The start command: stubs/run.sh [arguments of IsbnTitler.exe]
# Builds the program and the stand-ins when they are missing, starts the stand-in book web site
# when it is not running, gives the exe's folder a default.ini that reaches that site through the
# program's proxy settings when it has none, and runs the program under Mono with what Windows
# would give it: "\" paths (MONO_IOMAP) and ProgramFiles(x86), here stubs/ProgramFiles.
set -e
here=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$here")
dir=${ISBNTITLER_DIR:-$root/src/bin/Debug/net48}
port=${BOOKSERVER_PORT:-18080}
[ -f "$dir/IsbnTitler.exe" ] || dotnet build "$root/src/IsbnTitler.vbproj" -o "$dir" >&2
[ -f "$dir/UNLHA32.DLL" ] && [ -f "$dir/kernel32.dll" ] || bash "$here/build.sh" "$dir"
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  nohup python3 "$here/bookserver.py" "$port" >/dev/null 2>&1 &
  for _ in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.1; done
fi
[ -f "$dir/default.ini" ] || printf 'bProxy=True\nProxyUrl=127.0.0.1\nProxyPort=%s\n' "$port" > "$dir/default.ini"
export MONO_IOMAP=all
xvfb=()
[ -n "${DISPLAY:-}" ] || xvfb=(xvfb-run -a)
exec "${xvfb[@]}" env "ProgramFiles(x86)=$here/ProgramFiles" mono "$dir/IsbnTitler.exe" "$@"
