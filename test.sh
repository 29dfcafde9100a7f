#!/usr/bin/env bash
# Builds Financier and its tests and runs them under Mono, on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
exec xvfb-run -a -s "-screen 0 1600x1000x24" dotnet test tests/Financier.Tests.vbproj -nologo -v quiet "$@"
