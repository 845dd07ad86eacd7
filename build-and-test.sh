#!/bin/bash
# Builds every project of the solution, then runs every test project under Mono and Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build FenmeTix.slnx -nologo -v q
export MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
# Mono's runner can hang as it unloads the tests' domain after they ran (its timer thread, aborted
# while sorting, ends the process from inside the unload): a run that hangs is run once more. So is
# one that aborts, as libgdiplus can when the finalizer thread frees a font while a form draws.
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  for try in 1 2; do
    rc=0; timeout 900 xvfb-run -a mono "$runner" "$dll" -noshadow || rc=$?
    [ $rc -ne 124 ] && [ $rc -ne 134 ] && break
  done
  [ $rc -eq 0 ] || status=1
done
exit $status
