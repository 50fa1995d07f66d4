#!/usr/bin/env bash
# Starts the program as a user would: builds it and the datafono stand-in, brings up the serial
# line (socat) with the stand-in on its other end as COM<[PUERTO]> in the program's folder, runs
# App.exe under Mono (on Xvfb when there is no display) and stops the line when the program ends.
# Arguments go to the stand-in: tipo saldo tarjeta cuenta franquicia [extra ...] (stubs/datafono).
set -e
cd "$(dirname "$0")"
raiz=$PWD
dotnet build src/App.vbproj -c Release -nologo -v q
dotnet build stubs/datafono/Datafono.vbproj -c Release -nologo -v q
cd src/bin/Release/net48
gcc -shared -fPIC -o ptyioctl.so "$raiz/stubs/pty/ptyioctl.c" -ldl
[ $# -gt 0 ] || set -- 00 500000 4111111111111111 CR VISA 40 41 42 44 66
puerto=COM$(sed -n 's/^\[PUERTO\]=//p' CONFIG.belteto | tr -d '\r ')
socat pty,raw,echo=0,link="$puerto" "EXEC:mono $raiz/stubs/datafono/bin/Release/net48/Datafono.exe $*" &
linea=$!
trap 'kill $linea 2>/dev/null' EXIT
for i in $(seq 50); do [ -e "$puerto" ] && break; sleep 0.1; done
pantalla=()
[ -n "$DISPLAY" ] || pantalla=(xvfb-run -a)
"${pantalla[@]}" env MONO_IOMAP=all LD_PRELOAD="$PWD/ptyioctl.so" mono App.exe
