#!/usr/bin/env bash
# Builds SeldaNor with its tests and runs them under Xvfb, with HOME (where Mono keeps HKCU)
# and the machine registry in a new folder of their own, so the user's registry is never touched.
set -euo pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
dotnet build "$root/tests/SeldaNor.Tests/SeldaNor.Tests.vbproj" -nologo -v q
work="$(mktemp -d)"
export NUGET_PACKAGES="${NUGET_PACKAGES:-$HOME/.nuget/packages}" DOTNET_CLI_HOME="${DOTNET_CLI_HOME:-$HOME}"
export HOME="$work/home" MONO_REGISTRY_PATH="$work/registry" MONO_IOMAP=all
mkdir -p "$HOME" "$MONO_REGISTRY_PATH"
xvfb-run -a dotnet test "$root/tests/SeldaNor.Tests/SeldaNor.Tests.vbproj" --no-build -nologo "$@"
