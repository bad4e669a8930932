#!/bin/sh
# Builds the stand-ins for the native libraries into OUTDIR: libEzImage.so (ezimage.c),
# libEzDupliwin.so (ezdupliwin.c) and lib<name>.so for any other <name>.c in this folder.
# Usage: stubs/native/build.sh OUTDIR
set -e
out="${1:?usage: build.sh OUTDIR}"
here="$(cd "$(dirname "$0")" && pwd)"
command -v gcc >/dev/null 2>&1 || { apt-get update -qq && apt-get install -y -qq gcc >/dev/null; }
mkdir -p "$out"
cc="gcc -std=gnu11 -O2 -Wall -Wno-format-truncation -shared -fPIC"
$cc -fvisibility=hidden -o "$out/libEzImage.so" "$here/ezimage.c" -ldl -lpthread
$cc -fvisibility=hidden -o "$out/libEzDupliwin.so" "$here/ezdupliwin.c"
for src in "$here"/*.c; do
  name=$(basename "$src" .c)
  case "$name" in ezimage|ezdupliwin) continue ;; esac
  $cc -o "$out/lib$name.so" "$src"
done
