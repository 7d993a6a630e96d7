#!/bin/sh
# The serial link to the device stand-in (stubs/FiscalDevice, which no machine here has for
# real): a socat pair of pseudo-terminals whose program end is linked as /dev/ttyUSBn, where Mono
# looks for serial ports, and the LD_PRELOAD library stubs/ptyioctl.c for the modem lines.
#   fiscal-link.sh device [S|E] [serial] [model]  starts a device on a new link and prints the
#                                                 port's name; its console stays the keypad
#   fiscal-link.sh run COMMAND...                 runs COMMAND with the library preloaded,
#                                                 MONO_IOMAP=all, the Greek locale
#                                                 el_GR.ISO-8859-7, in a display of its own (Xvfb)
#   fiscal-link.sh start [S|E] [serial] [model]   builds the program and starts it with a device
set -e
stubs=$(cd "$(dirname "$0")" && pwd)

prepare() {
    mkdir -p "$stubs/bin"
    gcc -shared -fPIC -o "$stubs/bin/ptyioctl.so" "$stubs/ptyioctl.c" -ldl
    dotnet build "$stubs/FiscalDevice" -o "$stubs/FiscalDevice/bin/out" -v q -nologo >/dev/null
    export LD_PRELOAD="$stubs/bin/ptyioctl.so" MONO_IOMAP=all LC_ALL=el_GR.ISO-8859-7
}

link() {
    n=20
    while [ -e /dev/ttyUSB$n ] || [ -L /dev/ttyUSB$n ]; do n=$((n + 1)); done
    port=/dev/ttyUSB$n
    dir=$(mktemp -d)
    socat pty,raw,echo=0,link=$port pty,raw,echo=0,link=$dir/device &
    socat=$!
    while [ ! -e $dir/device ] || [ ! -e $port ]; do sleep 0.1; done
    echo $port
    exec 3<&0
    mono "$stubs/FiscalDevice/bin/out/FiscalDevice.exe" $dir/device "$@" <&3 &
    device=$!
    trap 'kill $device $socat 2>/dev/null; rm -rf $dir' EXIT INT TERM HUP
}

case "$1" in
device)
    shift
    link "$@"
    wait $device
    ;;
run)
    shift
    prepare
    exec xvfb-run -a "$@"
    ;;
start)
    shift
    prepare
    dotnet build "$stubs/../src" -o "$stubs/../src/bin/out" -v q -nologo
    link "$@"
    cd "$stubs/../src/bin/out"
    if [ -n "$DISPLAY" ]; then mono RALDADOR.exe; else xvfb-run -a mono RALDADOR.exe; fi
    ;;
esac
