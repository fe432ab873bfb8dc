#!/usr/bin/env bash
# Starts the stand-in PLC (stubs/PlcStandIn) for one link, prints what to enter in the network
# settings, and cleans up when it ends (Ctrl+C, or its standard input closing).
#   bash stubs/plc.sh serial   a socat pty pair: prints the port path to enter, and the
#                              LD_PRELOAD shim the program that opens the port needs under Mono
#   bash stubs/plc.sh fins     (as root) its own network namespace: prints the IP address and
#                              UDP port to enter
set -u
here=$(cd "$(dirname "$0")" && pwd)
exe=$here/PlcStandIn/bin/Debug/net48/PlcStandIn.exe
[ -f "$exe" ] || dotnet build "$here/PlcStandIn/PlcStandIn.vbproj" -nologo -v q >&2
case "${1:-}" in
serial)
    [ -f "$here/bin/ptyshim.so" ] || { mkdir -p "$here/bin" && gcc -shared -fPIC -o "$here/bin/ptyshim.so" "$here/ptyshim.c" -ldl; }
    dir=$(mktemp -d)
    socat pty,raw,echo=0,link="$dir/plc" pty,raw,echo=0,link="$dir/port" &
    link=$!
    trap 'kill $link 2>/dev/null; rm -rf "$dir"' EXIT
    while [ ! -e "$dir/port" ] || [ ! -e "$dir/plc" ]; do sleep 0.1; done
    stty -F "$dir/plc" raw -echo
    echo "port $dir/port"
    echo "LD_PRELOAD=$here/bin/ptyshim.so"
    mono "$exe" serial "$dir/plc"
    ;;
fins)
    ns=hostlink-plc
    ip netns del $ns 2>/dev/null; ip link del hlplc0 2>/dev/null
    trap 'ip netns del $ns 2>/dev/null; ip link del hlplc0 2>/dev/null' EXIT
    ip netns add $ns
    ip link add hlplc0 type veth peer name hlplc1 netns $ns
    ip addr add 10.200.0.1/30 dev hlplc0 && ip link set hlplc0 up
    ip -n $ns addr add 10.200.0.2/30 dev hlplc1 && ip -n $ns link set hlplc1 up && ip -n $ns link set lo up
    echo "ip 10.200.0.2 port 9600"
    ip netns exec $ns mono "$exe" fins 9600
    ;;
*)
    echo "usage: bash stubs/plc.sh serial|fins" >&2
    exit 2
    ;;
esac
