#!/usr/bin/env bash
# STAND-IN LAB, NO REAL PLAYERS: a test network of the project's own, with
# plain stand-ins for TNET300 media players, so NortaLor's player code can run
# here. Everything lives in Linux network namespaces that this script creates;
# they have no default route and no link to the host's network.
#
# Usage (as root):
#   bash stubs/tnet300/lab.sh start [N] [--plain]
#       Stops any previous lab, then creates
#         tnet-loader   the loader side: bridge br0 with 10.77.0.1/24, lo up.
#                       Run the program and its network tests here (exec).
#         tnet-p1..pN   N players (default 1, at most 39): eth0 joined by a veth
#                       to br0, address 10.77.0.(10+i)/24, MAC 00:16:e8:00:00:ii
#                       (ii = i in hex), answering ping and SNMP v1 on UDP 161
#                       (community "public"; a wrong community gets no answer).
#         tnet-plain    (--plain only) 10.77.0.50, MAC 02:00:00:00:00:50, answers
#                       ping and nothing else.
#       Writes the player addresses one per line to /tmp/tnet300-lab/players.
#       Player i keeps its state in /tmp/tnet300-lab/pI/ (media files in 0/, 2/,
#       4/ by media.fileTypeIndex; see agent.py for the rest; snmpd.log and
#       agent.log there too). The XAPP passcode of every player is $TNET_PASSCODE
#       (default 4711). Returns when every player answers SNMP.
#   bash stubs/tnet300/lab.sh stop
#       Ends every process in the lab's namespaces (the players' snmpd and
#       agents, and whatever was started there with exec) and deletes the
#       namespaces. /tmp/tnet300-lab stays for its logs; start wipes it.
#   bash stubs/tnet300/lab.sh exec CMD...
#       Runs CMD in tnet-loader (ip netns exec tnet-loader CMD...).
#
# Each player is Debian's snmpd in its namespace, with its own configuration
# (rwcommunity public) and a pass_persist handler, agent.py, for the subtree of
# 001_NortaLor/src/TNET300-MIB; snmpd does the SNMP encoding.
#
# Example, from the repository root:
#   bash stubs/tnet300/lab.sh start 2
#   bash stubs/tnet300/lab.sh exec snmpget -v1 -c public \
#       -M +001_NortaLor/src -m TNET300-MIB 10.77.0.11 TNET300-MIB::freeSpace.0
#   bash stubs/tnet300/lab.sh exec python3 -m http.server 8088 --bind 10.77.0.1 &
#   bash stubs/tnet300/lab.sh exec snmpset -v1 -c public -M +001_NortaLor/src \
#       -m TNET300-MIB 10.77.0.11 TNET300-MIB::storeVideoFile.0 s http://10.77.0.1:8088/a.mpg
#   bash stubs/tnet300/lab.sh stop
# (-m +TNET300-MIB works too, but on a machine without the IETF MIB files
# net-snmp then complains about its own default modules.)
#
# Player behaviour: see the comments in agent.py and the DESCRIPTIONs in
# TNET300-MIB. system.rebootSystem takes the player's eth0 down for
# $TNET_REBOOT_SECONDS (default 3) seconds: no ping, no SNMP; then it comes
# back with its saved configuration.

set -u

HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
REPO=$(cd "$HERE/../.." && pwd)
MIB=$REPO/001_NortaLor/src/TNET300-MIB
AGENT=$HERE/agent.py
LAB=/tmp/tnet300-lab
LOADER=tnet-loader
PLAIN=tnet-plain
NET=10.77.0
BRIDGE=br0
CLEAN_PATH=/usr/local/sbin:/usr/local/bin:/usr/sbin:/usr/bin:/sbin:/bin

die() { echo "lab.sh: $*" >&2; exit 1; }

lab_namespaces() {
    ip netns list 2>/dev/null | awk '{print $1}' \
        | grep -E "^($LOADER|$PLAIN|tnet-p[0-9]+)\$" || true
}

ns_setup() {    # ns: lo up, no IPv6 chatter
    ip -n "$1" link set lo up
    ip netns exec "$1" sysctl -qw net.ipv6.conf.all.disable_ipv6=1 2>/dev/null || true
    ip netns exec "$1" sysctl -qw net.ipv6.conf.default.disable_ipv6=1 2>/dev/null || true
}

add_host() {    # add_host NS PEERNAME MAC ADDRESS
    local ns=$1 peer=$2 mac=$3 addr=$4
    ip netns add "$ns" || die "cannot create namespace $ns"
    ns_setup "$ns"
    ip -n "$LOADER" link add "$peer" type veth peer name eth0 netns "$ns" \
        || die "cannot create veth for $ns"
    ip -n "$LOADER" link set "$peer" master "$BRIDGE" up
    ip -n "$ns" link set eth0 address "$mac"
    ip -n "$ns" addr add "$addr/24" dev eth0
    ip -n "$ns" link set eth0 up
}

stop_lab() {
    local ns pid pids
    if [ -f "$LAB/pids" ]; then
        while read -r pid; do
            [ -n "$pid" ] && kill "$pid" 2>/dev/null
        done < "$LAB/pids"
        rm -f "$LAB/pids"
    fi
    for ns in $(lab_namespaces); do
        pids=$(ip netns pids "$ns" 2>/dev/null)
        [ -n "$pids" ] && kill $pids 2>/dev/null
    done
    for _ in 1 2 3 4 5 6 7 8 9 10; do
        pids=""
        for ns in $(lab_namespaces); do pids="$pids $(ip netns pids "$ns" 2>/dev/null)"; done
        [ -z "${pids// /}" ] && break
        sleep 0.3
    done
    for ns in $(lab_namespaces); do
        pids=$(ip netns pids "$ns" 2>/dev/null)
        [ -n "$pids" ] && kill -9 $pids 2>/dev/null
    done
    for ns in $(lab_namespaces); do
        ip netns del "$ns" 2>/dev/null
    done
    return 0
}

start_lab() {
    local n=1 plain=0 a i mac ip dir root py
    for a in "$@"; do
        case $a in
            --plain) plain=1 ;;
            ''|*[!0-9]*) die "usage: lab.sh start [N] [--plain]" ;;
            *) n=$a ;;
        esac
    done
    [ "$n" -ge 1 ] && [ "$n" -le 39 ] || die "N must be 1..39"
    [ "$(id -u)" = 0 ] || die "must run as root"
    command -v snmpd >/dev/null || die "snmpd is not installed"
    [ -f "$MIB" ] || die "missing $MIB"
    py=$(python3 -c 'import sys; print(sys.executable)') || die "python3 not found"
    root=$("$py" "$AGENT" --mib "$MIB" --root) || die "cannot read $MIB"

    stop_lab
    rm -rf "$LAB"
    mkdir -p "$LAB"
    : > "$LAB/players"
    : > "$LAB/pids"

    ip netns add "$LOADER" || die "cannot create namespace $LOADER"
    ns_setup "$LOADER"
    ip -n "$LOADER" link add "$BRIDGE" type bridge forward_delay 0
    ip -n "$LOADER" addr add "$NET.1/24" dev "$BRIDGE"
    ip -n "$LOADER" link set "$BRIDGE" up

    for i in $(seq 1 "$n"); do
        ip=$NET.$((10 + i))
        mac=$(printf '00:16:e8:00:00:%02x' "$i")
        dir=$LAB/p$i
        mkdir -p "$dir/snmp"
        add_host "tnet-p$i" "vp$i" "$mac" "$ip"
        printf '%s\n' "${TNET_PASSCODE:-4711}" > "$dir/passcode"
        cat > "$dir/snmpd.conf" <<EOF
# stand-in TNET300 player $i (generated by lab.sh)
rwcommunity public
pass_persist $root $py $AGENT --dir $dir --mib $MIB --iface eth0 --reboot-seconds ${TNET_REBOOT_SECONDS:-3}
EOF
        setsid ip netns exec "tnet-p$i" env -i PATH="$CLEAN_PATH" MIBS= \
            SNMP_PERSISTENT_DIR="$dir/snmp" \
            snmpd -f -C -c "$dir/snmpd.conf" -p "$dir/snmpd.pid" -Lf "$dir/snmpd.log" udp:161 \
            < /dev/null > "$dir/snmpd.out" 2>&1 &
        echo $! >> "$LAB/pids"
        echo "$ip" >> "$LAB/players"
    done

    if [ "$plain" = 1 ]; then
        add_host "$PLAIN" vplain 02:00:00:00:00:50 "$NET.50"
    fi

    # wait until every player answers (system.tnetVersion.0)
    for ip in $(cat "$LAB/players"); do
        for _ in $(seq 1 40); do
            if ip netns exec "$LOADER" env MIBS= snmpget -v1 -c public -r0 -t1 -Oqv \
                    "$ip" "$root.1.1.1.0" >/dev/null 2>&1; then
                continue 2
            fi
            sleep 0.25
        done
        die "player $ip does not answer SNMP (see $LAB/p*/snmpd.log)"
    done
    echo "lab up: $(tr '\n' ' ' < "$LAB/players")$([ "$plain" = 1 ] && echo "plain $NET.50")"
}

case ${1:-} in
    start) shift; start_lab "$@" ;;
    stop) stop_lab ;;
    exec) shift; [ $# -ge 1 ] || die "usage: lab.sh exec CMD..."; exec ip netns exec "$LOADER" "$@" ;;
    *) die "usage: lab.sh start [N] [--plain] | stop | exec CMD..." ;;
esac
