#!/usr/bin/env bash
# Start programu z zastępnikami: buduje, uruchamia zastępnik SQL Servera (stubs/SqlServer/start.sh:
# przy pierwszym starcie tworzy bazę demo i wykonuje ZamowieniaGT/sql/*.sql), rejestruje ProgId
# DbMan.CoScrambler w rejestrze Mono (HKCR\DbMan.CoScrambler\CLSID) i uruchamia ZamowieniaGT.exe
# (albo, z argumentem "zestawienie", przykład hosta Subiekta GT startujący program przez wtyczkę).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build ZamowieniaGT.slnx -nologo -v q >/dev/null
stubs/SqlServer/start.sh
klucz="${MONO_REGISTRY_PATH:-/etc/mono/registry}/ClassesRoot/dbman.coscrambler/clsid"
mkdir -p "$klucz"
printf '<values>\n<value name=""\ntype="string">{358DFEB7-A577-46CC-B684-58B8920F35FF}</value>\n</values>\n' > "$klucz/values.xml"
PROGRAM=ZamowieniaGT/src/bin/Debug/net48
if [ "${1:-}" = "zestawienie" ]; then
  # Przykład hosta: Subiekt GT uruchamia program jako zestawienie własne (ZestManLib) z operatorem i magazynem.
  shift
  exec mono przyklad/HostZestawienia/bin/Debug/net48/HostZestawienia.exe "$@"
fi
cd "$PROGRAM"
exec mono ZamowieniaGT.exe "$@"
