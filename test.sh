#!/bin/bash
# Builds every part and runs every test under Mono, with Xvfb for the windows.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build OTP.slnx -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
MONO_IOMAP=all xvfb-run -a mono "$runner" */tests/bin/Debug/net48/*.Tests.dll -parallel none -noappdomain "$@" |
  awk -F'[:,] *' '{ print } /Total:/ { t += $2; f += $4 + $6 } END { print t - f " passed, " f " failed"; exit f > 0 }'
