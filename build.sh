#!/usr/bin/env bash
# Builds every part, makes the install folder (install/) and runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
install=$root/install
mkdir -p "$install"

# Stand-ins written in C: the KERNEL32 INI functions and the sensor program.
gcc -shared -fPIC -O2 -Wall -o "$install/libkernel32.so" stubs/kernel32/kernel32.c
gcc -O2 -Wall -o "$install/DriveSensor.exe" stubs/DriveSensor/DriveSensor.c

# Each program becomes a native bundle named as on Windows, with its config beside it.
for project in 001_dsmConsole/src/dsmConsole.vbproj 002_dsmOldDataCleanUp/src/dsmOldDataCleanUp.csproj \
    003_dsmAgent/src/dsmAgent.vbproj 004_dsmRetriever/src/dsmRetriever.vbproj \
    005_dsmStab/src/dsmStab.csproj 006_dsmWatcher/src/dsmWatcher.vbproj; do
  dotnet build -c Release --nologo -v q "$project"
  name=$(basename "${project%.*}")
  output=$(dirname "$project")/bin/Release/net48
  # mkbundle finds a referenced part (an .exe) only under the name .dll.
  for part in "$output"/*.exe; do
    [ "$part" = "$output/$name.exe" ] || cp "$part" "${part%.exe}.dll"
  done
  (cd "$output" && mkbundle --simple -o "$install/$name.bundle" "$name.exe" $(ls *.dll 2> /dev/null) --i18n all \
      --machine-config /etc/mono/4.5/machine.config --config /etc/mono/config > /dev/null)
  mv "$install/$name.bundle" "$install/$name.exe"
  cp "$output/$name.exe.config" "$install/"
done

# Tests: VB tests for the VB parts, C# tests for the C# parts; the windows need a display.
dotnet build -c Release --nologo -v q tests/cs/CsTests.csproj
runner=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
MONO_IOMAP=all xvfb-run -a mono "$runner" tests/vb/bin/Release/net48/VbTests.dll tests/cs/bin/Release/net48/CsTests.dll -noshadow -parallel none
