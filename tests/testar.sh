#!/bin/sh
# Compila os três programas, os stand-ins e os testes, e roda os testes sob o Mono num X
# (Xvfb, sem repetição de teclas: -r) com o openbox, que dá o foco às janelas como numa área
# de trabalho.
set -e
cd "$(dirname "$0")/.."
dotnet build Programas.slnx
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1024x768x24 -r" sh -c \
    'openbox >/dev/null 2>&1 & exec mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Debug/net48/Testes.dll "$@"' sh "$@"
