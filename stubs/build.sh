#!/usr/bin/env bash
# Builds the native stand-ins (the archiver DLLs over libarchive, and kernel32.dll) into the
# folder given, the folder of IsbnTitler.exe, where Mono looks for a DllImport by its file name.
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=${1:?usage: build.sh <folder of IsbnTitler.exe>}
mkdir -p "$out"
gcc -shared -fPIC -O2 -o "$out/UNLHA32.DLL" "$here/arcdll.c" -larchive
for name in UNZIP32.DLL UNRAR32.DLL 7-ZIP32.DLL; do cp "$out/UNLHA32.DLL" "$out/$name"; done
gcc -shared -fPIC -O2 -o "$out/kernel32.dll" "$here/kernel32.c"
