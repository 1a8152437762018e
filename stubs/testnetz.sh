#!/usr/bin/env bash
# STAND-IN for the office LAN with the computer to wake, and for a printer.
# Builds two network namespaces joined by a veth pair: "pelvonix" (the program's side, 10.77.0.1/24)
# and "wecker" (10.77.0.2/24, MAC 02:00:00:77:00:02, the computer named wecker-pc); every other
# address of 10.77.0.0/24 is silent. It names every address of that /24 in the program's hosts file,
# routes the Wake-on-LAN broadcast onto the veth, starts cupsd with a CUPS-PDF queue as the default
# printer, then runs the given command inside "pelvonix" (where no DISPLAY is set, under xvfb-run with
# openbox as the window manager, which minimizes windows as a desktop does).
# Nothing sent there can leave this machine. Needs root. Safe to run twice; stops at the first
# failing step and then runs nothing.
# Usage: stubs/testnetz.sh COMMAND [ARGS...]
set -euo pipefail
[ $# -gt 0 ] || { echo "usage: $0 COMMAND [ARGS...]" >&2; exit 2; }

NS=pelvonix
PC=wecker

if ! ip netns exec "$NS" ip -4 addr show dev pnx0 2>/dev/null | grep -q 10.77.0.1/24; then
    ip netns del "$NS" 2>/dev/null || true
    ip netns del "$PC" 2>/dev/null || true
    ip netns add "$NS"
    ip netns add "$PC"
    ip link add pnx0 netns "$NS" type veth peer name pnx1 netns "$PC"
    ip -n "$NS" link set lo up
    ip -n "$NS" addr add 10.77.0.1/24 dev pnx0
    ip -n "$NS" link set pnx0 up
    ip -n "$NS" route add 255.255.255.255/32 dev pnx0
    ip -n "$PC" link set lo up
    ip -n "$PC" link set pnx1 address 02:00:00:77:00:02
    ip -n "$PC" addr add 10.77.0.2/24 dev pnx1
    ip -n "$PC" link set pnx1 up
fi

mkdir -p "/etc/netns/$NS"
{
    echo "127.0.0.1 localhost"
    echo "10.77.0.1 $(hostname)"
    echo "10.77.0.2 wecker-pc"
    for i in $(seq 3 254); do echo "10.77.0.$i leer-$i"; done
} > "/etc/netns/$NS/hosts"

cups_laeuft() { lpstat -r 2>/dev/null | grep -q "is running"; }
cups_laeuft || cupsd
for i in $(seq 50); do cups_laeuft && break; sleep 0.2; done
cups_laeuft
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF

if [ -n "${DISPLAY:-}" ]; then
    exec ip netns exec "$NS" "$@"
fi
exec ip netns exec "$NS" xvfb-run -a sh -c 'openbox >/dev/null 2>&1 & sleep 1; exec "$@"' sh "$@"
