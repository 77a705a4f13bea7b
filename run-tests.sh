#!/usr/bin/env bash
# Buduje całe rozwiązanie i uruchamia wszystkie testy pod Mono (Xvfb, gdy nie ma ekranu).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build ZamowieniaGT.slnx -nologo -v q
T=tests/ZamowieniaGT.Tests/bin/Debug/net48/ZamowieniaGT.Tests.exe
# Własny HOME: rejestr użytkownika Mono (ustawienia programu) osobny dla testów.
export HOME="$(mktemp -d)" INSERT_STUB_LOG="$HOME/InsERT-stub.log"
if [ -z "${DISPLAY:-}" ]; then
  xvfb-run -a -s "-screen 0 1280x1024x24" mono "$T" "$@"
else
  mono "$T" "$@"
fi
