#!/bin/sh
# Builds the Wtsapi32.dll stand-in as bin/libwtsapi32.so; ZamowieniaGT.exe.config's dllmap points Mono at it.
cd "$(dirname "$0")" && mkdir -p bin && gcc -shared -fPIC -o bin/libwtsapi32.so wtsapi32.c
