#!/bin/bash
# Builds every project of the solution, then runs every test project under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build FenmeTix.slnx -nologo -v q
export MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  xvfb-run -a mono "$runner" "$dll" -noshadow || status=1
done
exit $status
