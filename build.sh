#!/usr/bin/env bash
# Builds the stand-ins of stubs/ and the program.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p stubs/ftd2xx/bin
gcc -O2 -shared -fPIC -o stubs/ftd2xx/bin/FTD2XX.DLL stubs/ftd2xx/ftd2xx.c -lm
dotnet build -nologo -v q stubs/System.Management
dotnet build -nologo -v q src
