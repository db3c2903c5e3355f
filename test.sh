#!/usr/bin/env bash
# Builds everything, stand-ins included, and runs the tests under Mono in a virtual display.
set -euo pipefail
cd "$(dirname "$0")"
./build.sh
LD_LIBRARY_PATH="$PWD/stubs/ftd2xx/bin" xvfb-run -a dotnet test tests
