#!/bin/bash
# Builds every project of the solution, then runs every test project under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build FenmeTix.slnx -nologo -v q
export MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
# The main program reads a first argument without a dash as its instance number, so the tests are
# reached through a path that has one.
ln -sfn "$PWD" /tmp/vision-tests
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  xvfb-run -a mono "$runner" "/tmp/vision-tests/$dll" -noshadow || status=1
done
exit $status
