#!/bin/bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono on a virtual
# display. The tests get a home of their own, so the settings (registry) they write stay there.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Melvolio.Tests/Melvolio.Tests.vbproj -nologo -v q
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out="$PWD/tests/Melvolio.Tests/bin/Debug/net48"
export HOME="$(mktemp -d)" MONO_IOMAP=all
cd "$out"
xvfb-run -a mono "$runner" "$out/Melvolio.Tests.dll" -noshadow -parallel none "$@"
