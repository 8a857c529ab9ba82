#!/bin/bash
# Installs what is missing (Debian packages, NuGet restore), builds every part and runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
missing=()
for package in mono-devel xvfb xauth mariadb-server fonts-liberation; do
    dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}"
fi
dotnet build Backend.slnx
bash stubs/start.sh
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
export MONO_IOMAP=all
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/CSharpTests/bin/Debug/net48/CSharpTests.dll tests/VBTests/bin/Debug/net48/VBTests.dll
