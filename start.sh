#!/usr/bin/env bash
# Builds and starts StormWISE under Mono, with the stand-in MapWinGIS registration (stubs/registry).
set -euo pipefail
cd "$(dirname "$0")/StormWISE"
dotnet build src/StormWISE.vbproj -nologo -v q
MONO_REGISTRY_PATH="$PWD/stubs/registry" MONO_IOMAP=all exec mono src/bin/Debug/net48/StormWISE.exe "$@"
