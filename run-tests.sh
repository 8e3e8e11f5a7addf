#!/bin/bash
# Builds every part and runs the tests under Mono, in a virtual X display, with a fresh folder as
# ApplicationData so that no real settings file is read or written.
set -e
cd "$(dirname "$0")"
dotnet build Clipanizer.slnx
export XDG_CONFIG_HOME="$(mktemp -d)" MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" tests/bin/Debug/net48/ClipanizerTests.dll -noshadow "$@"
