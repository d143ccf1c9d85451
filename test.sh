#!/bin/bash
# Installs what is missing (Mono, Xvfb), builds everything and runs the tests under Mono in Xvfb.
set -e
cd "$(dirname "$0")"
if ! dpkg -s mono-complete xvfb xauth >/dev/null 2>&1; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends mono-complete xvfb xauth
fi
dotnet build YJK.sln -nologo
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -noshadow
