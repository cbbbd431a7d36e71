#!/bin/sh
# Builds the printer stand-in once per DLL name the NFC-e printing loads, into the folder given
# (default: the current one). Mono finds "X.dll" as "libX.dll.so" next to the program.
set -e
destino=${1:-.}
fonte=$(dirname "$0")/impressoras.c
for dll in InterfaceEpsonNF32 InterfaceEpsonNF64 MP2032 MP2064 DarumaFrameWork32 DarumaFrameWork64; do
  cc -shared -fPIC -O2 -DBIBLIOTECA="\"$dll\"" -o "$destino/lib$dll.dll.so" "$fonte"
done
