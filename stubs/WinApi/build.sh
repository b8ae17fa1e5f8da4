#!/bin/sh
# Builds libwinapi.so (the stand-in for the Windows DLL calls, see winapi.c) into the given folder.
# Usage: build.sh OUTPUT_FOLDER
set -e
out=${1:?usage: build.sh OUTPUT_FOLDER}
mkdir -p "$out"
gcc -shared -fPIC -O2 -Wall -o "$out/libwinapi.so" "$(dirname "$0")/winapi.c" -ldl
