#!/bin/bash
# Stand-in copiers for GENEVA: one Debian snmpd per loopback address, each answering SNMP with
# printer-like values (sysDescr, hrDeviceDescr.1, Printer-MIB counters, a vendor subtree).
#
#   stubs/snmpd/agents.sh start     start every agent (those already running are left alone)
#   stubs/snmpd/agents.sh stop      stop the agents started from here
#   stubs/snmpd/agents.sh status    show which agents run
#
# Run as root (UDP port 161). Needs only the snmpd package; the snmp tools are not needed.
# Each agent-127.0.0.N.conf beside this script is one agent, bound to udp:127.0.0.N:161:
#   127.0.0.2  KYOCERA TASKalfa 3253ci        v1 + v2c  community public
#   127.0.0.3  KONICA MINOLTA bizhub C258     v1 + v2c  community public
#   127.0.0.4  Canon iR-ADV C5535             v1 only   community public
#   127.0.0.5  RICOH MP C3004ex               v1 + v2c  community public
# Runtime files (pid, log, persistent dir) go under $GENEVA_SNMPD_RUN, by default
# ${TMPDIR:-/tmp}/geneva-snmpd/127.0.0.N/. Nothing in /etc/snmp or /var/lib/snmp is read or
# written: -C skips the default configuration files and SNMP_PERSISTENT_DIR moves the
# persistent data.
set -u

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
RUN="${GENEVA_SNMPD_RUN:-${TMPDIR:-/tmp}/geneva-snmpd}"
SNMPD="$(command -v snmpd || echo /usr/sbin/snmpd)"

# Address of each agent, taken from the configuration file names.
addresses() {
    local f
    for f in "$HERE"/agent-127.0.0.*.conf; do
        [ -e "$f" ] || continue
        f="${f##*/agent-}"
        echo "${f%.conf}"
    done
}

# Pid of the agent for address $1 if it runs, else nothing.
running_pid() {
    local pidfile="$RUN/$1/snmpd.pid" pid
    [ -s "$pidfile" ] || return 1
    pid="$(tr -dc '0-9' < "$pidfile")"
    [ -n "$pid" ] && [ -r "/proc/$pid/cmdline" ] || return 1
    tr '\0' ' ' < "/proc/$pid/cmdline" | grep -q -- "snmpd .*agent-$1.conf" || return 1
    echo "$pid"
}

# True when a UDP socket is bound to $1:161 (read from /proc, no extra tool needed).
bound() {
    local hex
    hex="$(printf '%02X%02X%02X%02X:00A1' $(echo "$1" | awk -F. '{print $4, $3, $2, $1}'))"
    grep -q " $hex " /proc/net/udp
}

start_one() {
    local ip="$1" dir="$RUN/$1" i
    if running_pid "$ip" > /dev/null; then
        echo "snmpd $ip: already running (pid $(running_pid "$ip"))"
        return 0
    fi
    if bound "$ip"; then
        echo "snmpd $ip: udp:$ip:161 is already taken by another process" >&2
        return 1
    fi
    rm -rf "$dir/persist"
    mkdir -p "$dir/persist" "$dir/mibs"
    rm -f "$dir/snmpd.pid"
    # -C: only the -c file; -m/-M: load no MIB files (all OIDs are numeric); -Lf: log file;
    # -I -smux: no SMUX listener on TCP 199.
    SNMP_PERSISTENT_DIR="$dir/persist" SNMPCONFPATH="$dir/persist" \
        "$SNMPD" -C -c "$HERE/agent-$ip.conf" -p "$dir/snmpd.pid" -Lf "$dir/snmpd.log" \
        -m "" -M "$dir/mibs" -I -smux
    for i in $(seq 1 50); do
        if running_pid "$ip" > /dev/null && bound "$ip"; then
            echo "snmpd $ip: started (pid $(running_pid "$ip"))"
            return 0
        fi
        sleep 0.1
    done
    echo "snmpd $ip: did not start; see $dir/snmpd.log" >&2
    tail -n 5 "$dir/snmpd.log" >&2 2> /dev/null
    return 1
}

stop_one() {
    local ip="$1" pid i
    pid="$(running_pid "$ip")" || { rm -f "$RUN/$ip/snmpd.pid"; return 0; }
    kill -TERM "$pid" 2> /dev/null
    for i in $(seq 1 50); do
        [ -d "/proc/$pid" ] || break
        sleep 0.1
    done
    [ -d "/proc/$pid" ] && kill -KILL "$pid" 2> /dev/null
    rm -f "$RUN/$ip/snmpd.pid"
    echo "snmpd $ip: stopped"
}

status=0
case "${1:-}" in
    start)
        [ -x "$SNMPD" ] || { echo "snmpd not found (apt-get install snmpd)" >&2; exit 1; }
        for ip in $(addresses); do start_one "$ip" || status=1; done
        ;;
    stop)
        for ip in $(addresses); do stop_one "$ip"; done
        ;;
    status)
        for ip in $(addresses); do
            if pid="$(running_pid "$ip")"; then echo "snmpd $ip: running (pid $pid)"
            else echo "snmpd $ip: stopped"; status=3; fi
        done
        ;;
    *)
        echo "usage: $0 start|stop|status" >&2
        exit 2
        ;;
esac
exit $status
