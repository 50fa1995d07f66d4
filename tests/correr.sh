#!/usr/bin/env bash
# Construye el programa, el lanzador, el datafono de stubs/ y las pruebas, y las corre con xunit bajo
# Mono (en Xvfb si no hay pantalla). Necesita mono, socat, xdotool y gcc.
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/Pruebas/Pruebas.vbproj -c Release -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"
pantalla=()
[ -n "$DISPLAY" ] || pantalla=(xvfb-run -a)
rc=0
"${pantalla[@]}" mono "$runner" tests/Pruebas/bin/Release/net48/Pruebas.dll -noshadow "$@" | tee /tmp/pruebas.log || rc=$?
awk '/Total: /{gsub(",","");for(i=1;i<=NF;i++){if($i=="Total:")t=$(i+1);if($i=="Failed:")f=$(i+1);if($i=="Errors:")e=$(i+1)}} END{print t-f-e " passed, " f+e " failed"}' /tmp/pruebas.log
exit $rc
