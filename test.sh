#!/usr/bin/env bash
# Builds both parts and runs every test under Mono (forms under the X display in DISPLAY).
set -euo pipefail
cd "$(dirname "$0")"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
for project in NpsOptimizer/tests/NpsOptimizer.Tests/NpsOptimizer.Tests.csproj StormWISE/tests/StormWISE.Tests/StormWISE.Tests.vbproj; do
    dotnet build "$project" -nologo -v q
    dir=$(dirname "$project")
    name=$(basename "$project" | sed 's/\.[a-z]*proj$//')
    MONO_IOMAP=all mono "$runner" "$dir/bin/Debug/net48/$name.dll" -noshadow -parallel none || status=1
done
exit $status
