#!/usr/bin/env bash
# Builds every project and runs all tests under Mono, on a virtual display, one at a time:
# Mono's GDI+ text layout is not safe across threads.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build iGrid.slnx -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" \
  EvteRio.Windows.iGridLib/tests/bin/Debug/net48/EvteRio.Windows.iGridLib.Tests.dll \
  iGridNetAxWrapper/tests/bin/Debug/net48/iGridNetAxWrapper.Tests.dll -parallel none
