#!/bin/bash
# Builds every project of the solution and runs both test projects under Mono, inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build Midarel.sln -nologo -v:q
export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" tests/Midarel.Tests/bin/Debug/Midarel.Tests.dll tests/VALRIVIA.Tests/bin/Debug/VALRIVIA.Tests.dll -noshadow
