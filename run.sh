#!/usr/bin/env bash
# Builds and runs the SCD80 tools under Mono.  Usage: bash run.sh test | start | fennovik ARGS | com80 ARGS
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
# Mono draws the designers' "Microsoft Sans Serif" with the font this file maps it to.
export FONTCONFIG_FILE=$root/stubs/fonts.conf

deps() {
  if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v gcc >/dev/null \
     || ! ls /usr/lib/libgdiplus.so* >/dev/null 2>&1 || ! [ -d /usr/share/fonts/truetype/liberation ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth libgdiplus gcc libc6-dev fonts-liberation
  fi
}

build() {
  mkdir -p stubs/bin
  gcc -O2 -Wall -o stubs/bin/plc80 stubs/plc80.c
  gcc -O2 -Wall -shared -fPIC -o stubs/bin/libptyioctl.so stubs/ptyioctl.c -ldl
  gcc -O2 -Wall -shared -fPIC -o stubs/bin/libkernel32.so stubs/kernel32.c
  dotnet build SCD80.slnx -nologo -v q -clp:ErrorsOnly
}

# Runs a program under Mono with the pseudo-terminal library preloaded, in a window under Xvfb
# when there is no display.
monorun() {
  if [ -z "${DISPLAY:-}" ]; then set -- xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; fi
  LD_PRELOAD=$root/stubs/bin/libptyioctl.so "$@"
}

case "${1:-}" in
  test)
    deps
    build
    runner=$(ls "$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: //')"nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
    cd tests/bin/Debug/net48
    set +e
    # In process: under Mono the runner's separate agent can drop its connection while it stops.
    monorun mono "$runner" Pruebas.dll --inprocess --noresult --labels=Before | tee /tmp/pruebas.log
    rc=${PIPESTATUS[0]}
    set -e
    sed -n 's/^ *Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' /tmp/pruebas.log
    exit "$rc"
    ;;
  start)
    deps
    build
    cd 002_Mon80net/src/bin/Debug/net48
    "$root/stubs/bin/plc80" 3 &
    plc=$!
    trap 'kill $plc' EXIT
    monorun mono Mon80net.exe
    ;;
  fennovik)
    deps
    build
    shift
    mono 001_FennoVik/ejemplo/bin/Debug/net48/EjemploFV.exe "$@"
    ;;
  com80)
    # COM80's example in a folder of its own (a copy of the sample configuration unless a folder is
    # given), with the PLC stand-in on the COM port of that configuration.
    deps
    build
    shift
    if [ -d "${1:-}" ]; then dir=$(cd "$1" && pwd); shift; else dir=$(mktemp -d); cp 004_clsSCD80ComBlk2/ejemplo/cfg/* "$dir"; fi
    com=$(cut -f2 "$dir/COM.cfg" | head -1)
    cd "$dir"
    "$root/stubs/bin/plc80" "$com" &
    plc=$!
    trap 'kill $plc' EXIT
    monorun mono "$root/004_clsSCD80ComBlk2/ejemplo/bin/Debug/net48/Ejemplo80.exe" "$dir" "$@"
    ;;
  *)
    echo "usage: bash run.sh test | start | fennovik ARGS | com80 ARGS" >&2
    exit 2
    ;;
esac
