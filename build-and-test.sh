#!/usr/bin/env bash
# Builds every project of the solution, starts the local stand-in server, and runs the test projects under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Project.slnx -nologo -v:q
bash stubs/Server/start.sh
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
status=0
for t in tests/*/bin/Debug/net48/*.Tests.dll; do
  (cd "$(dirname "$t")" && xvfb-run -a mono "$runner" "$(basename "$t")" -noappdomain) || status=1
done
exit $status
