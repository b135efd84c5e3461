#!/bin/bash
# Local stand-ins for the customer's server, for running GENEVA's transfers here. Everything
# listens on 127.0.0.1 only:
#
#   FTP, and FTP over explicit TLS (AUTH TLS)   127.0.0.1:2121   Debian's vsftpd
#   FTP over implicit SSL (FTPS)                127.0.0.1:9990   Debian's vsftpd
#   SFTP                                        127.0.0.1:2222   Debian's OpenSSH sshd
#
# One account for all three: user geneva, password GenevaTest1 (a local Unix user made here,
# with no shell). Its root is the same folder for FTP and SFTP, locked in (chroot) both ways,
# and holds the folders the programs use: ID MIBV5 MARQUES MACHINES LOG LOG_MODELS
# MIB_INCONNUS MIB_RECUP_MANUEL MODIFICATION. So "ID/x.xml" and "/ID/x.xml" name the same file
# over every protocol, and the account may upload and delete in those folders.
#
#   stubs/servers.sh start    make what is missing, start what is not running, trust the FTPS
#                             certificate for Mono, check each server with curl
#   stubs/servers.sh stop     stop the servers and withdraw the certificate's trust
#   stubs/servers.sh status   show what runs
#
# Both also start/stop the SNMP agents of stubs/snmpd/agents.sh when that file exists.
#
# Run as root. Needs the Debian packages vsftpd, openssh-server, openssl, ca-certificates,
# ca-certificates-mono (for cert-sync) and curl. The configuration templates are in servers/
# beside this script; generated files (configurations, self-signed certificate, SSH host key,
# pid files, logs) and the FTP/SFTP root go under $GENEVA_SERVERS_RUN, by default
# /run/geneva-servers. sshd's chroot needs every folder of that path to be owned by root and
# writable by nobody else, so it cannot be under /tmp.
#
# Outside that folder, start writes: the user geneva (kept by stop), the PAM service
# /etc/pam.d/geneva-ftp (vsftpd's own one refuses users without a login shell), and the
# certificate /usr/local/share/ca-certificates/geneva-test-ftps.crt, added to the system CA
# bundle and, by cert-sync, to Mono's trust store, so that a Mono client sees no SSL policy
# error for 127.0.0.1. stop removes the last two again.
set -u

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
RUN="${GENEVA_SERVERS_RUN:-/run/geneva-servers}"
ROOT="$RUN/ftproot"
ACCOUNT=geneva
PASSWORD=GenevaTest1
FTP_PORT=2121      # plain FTP and explicit TLS
FTPS_PORT=9990     # implicit SSL
SFTP_PORT=2222
PAM_NAME=geneva-ftp
PAM_FILE=/etc/pam.d/$PAM_NAME
CA_FILE=/usr/local/share/ca-certificates/geneva-test-ftps.crt
FOLDERS="ID MIBV5 MARQUES MACHINES LOG LOG_MODELS MIB_INCONNUS MIB_RECUP_MANUEL MODIFICATION"
VSFTPD=/usr/sbin/vsftpd
SSHD=/usr/sbin/sshd
AGENTS="$HERE/snmpd/agents.sh"

say() { echo "servers: $*"; }
fail() { echo "servers: $*" >&2; return 1; }

# True when something listens on TCP 127.0.0.1:$1 or on every address at port $1.
listening() {
    ss -Hltn "sport = :$1" 2>/dev/null | grep -Eq "(127\.0\.0\.1|0\.0\.0\.0|\*|\[::\]|\[::ffff:127\.0\.0\.1\]):$1\b"
}

# Pid from pid file $1 when that process runs $2 with configuration $3, else nothing.
our_pid() {
    local pid
    [ -s "$1" ] || return 1
    pid="$(tr -dc '0-9' < "$1")"
    [ -n "$pid" ] && [ -r "/proc/$pid/cmdline" ] || return 1
    tr '\0' ' ' < "/proc/$pid/cmdline" | grep -q -- "$2.*$3" || return 1
    echo "$pid"
}

wait_listening() {
    local i
    for i in $(seq 50); do
        listening "$1" && return 0
        sleep 0.1
    done
    return 1
}

# Fills the @NAME@ placeholders of template $1 from the NAME=value arguments that follow.
fill() {
    local template="$1" expr=() kv
    shift
    for kv in "$@"; do
        expr+=(-e "s|@${kv%%=*}@|${kv#*=}|g")
    done
    sed "${expr[@]}" "$template"
}

setup_account() {
    if ! getent passwd "$ACCOUNT" > /dev/null; then
        useradd --no-create-home --home-dir "$ROOT" --shell /usr/sbin/nologin \
            --comment "GENEVA test FTP/SFTP account" "$ACCOUNT" || return 1
    else
        usermod --home "$ROOT" "$ACCOUNT" > /dev/null 2>&1 || true
    fi
    echo "$ACCOUNT:$PASSWORD" | chpasswd || return 1

    # Root-owned and not writable by others, as sshd's ChrootDirectory and vsftpd's chroot want;
    # the account writes in the folders below it.
    install -d -m 755 -o root -g root "$RUN" "$ROOT" "$RUN/empty"
    local f
    for f in $FOLDERS; do
        install -d -m 755 -o "$ACCOUNT" -g "$ACCOUNT" "$ROOT/$f"
    done
    echo "$ACCOUNT" > "$RUN/vsftpd.users"

    # vsftpd's Debian PAM service also wants a login shell listed in /etc/shells; this one
    # checks the password and the account only.
    cat > "$PAM_FILE" <<EOF
# Written by GENEVA's stubs/servers.sh for its local test FTP servers; removed by "stop".
auth     required  pam_unix.so
account  required  pam_unix.so
session  required  pam_unix.so
EOF
}

setup_keys() {
    if [ ! -s "$RUN/ftps.crt" ] || [ ! -s "$RUN/ftps.key" ]; then
        say "making the self-signed FTPS certificate (CN and IP SAN 127.0.0.1)"
        openssl req -x509 -newkey rsa:2048 -nodes -sha256 -days 3650 \
            -keyout "$RUN/ftps.key" -out "$RUN/ftps.crt" -subj "/CN=127.0.0.1" \
            -addext "subjectAltName=IP:127.0.0.1" \
            -addext "basicConstraints=critical,CA:TRUE" \
            -addext "keyUsage=critical,digitalSignature,keyEncipherment,keyCertSign" \
            -addext "extendedKeyUsage=serverAuth" 2> /dev/null || return 1
        chmod 600 "$RUN/ftps.key"
    fi
    if [ ! -s "$RUN/ssh_host_ed25519_key" ]; then
        # Ed25519: SSH.NET 2020 cannot check the RSA SHA-2 signatures OpenSSH now insists on.
        ssh-keygen -q -t ed25519 -N "" -C "geneva-test-sftp" -f "$RUN/ssh_host_ed25519_key" || return 1
    fi
}

# Writes configuration $1 from standard input; a server still running on an older version of it
# (pid file $2, program $3) is stopped, so that start brings it up again with the new one.
put_config() {
    local conf="$1"
    cat > "$conf.new"
    chmod 600 "$conf.new"
    if cmp -s "$conf.new" "$conf"; then
        rm -f "$conf.new"
    else
        [ -e "$conf" ] && stop_pid "$2" "$3" "$conf" "server with an older $conf"
        mv -f "$conf.new" "$conf"
    fi
}

write_configs() {
    fill "$HERE/servers/vsftpd.conf.in" PORT=$FTP_PORT RUN="$RUN" ROOT="$ROOT" PAM=$PAM_NAME \
        PASV_MIN=40000 PASV_MAX=40049 IMPLICIT=NO FORCE_SSL=NO \
        | put_config "$RUN/vsftpd-$FTP_PORT.conf" "$RUN/vsftpd-$FTP_PORT.pid" "$VSFTPD"
    fill "$HERE/servers/vsftpd.conf.in" PORT=$FTPS_PORT RUN="$RUN" ROOT="$ROOT" PAM=$PAM_NAME \
        PASV_MIN=40050 PASV_MAX=40099 IMPLICIT=YES FORCE_SSL=YES \
        | put_config "$RUN/vsftpd-$FTPS_PORT.conf" "$RUN/vsftpd-$FTPS_PORT.pid" "$VSFTPD"
    fill "$HERE/servers/sshd_config.in" PORT=$SFTP_PORT RUN="$RUN" ROOT="$ROOT" USER=$ACCOUNT \
        | put_config "$RUN/sshd_config" "$RUN/sshd.pid" "$SSHD"
}

# Mono trusts what cert-sync copied from the system CA bundle into its own store; cert-sync
# also drops from that store what the bundle no longer has, so the certificate goes through
# the system bundle rather than straight into Mono's store.
trust_cert() {
    local hash
    hash="$(openssl x509 -noout -hash -in "$RUN/ftps.crt")"
    if cmp -s "$RUN/ftps.crt" "$CA_FILE" && [ -e "/usr/share/.mono/new-certs/Trust/$hash.0" ]; then
        return 0
    fi
    say "trusting the FTPS certificate (system CA bundle, then Mono's store with cert-sync)"
    install -D -m 644 "$RUN/ftps.crt" "$CA_FILE"
    update-ca-certificates > /dev/null 2>&1
    grep -q "$(sed -n 2p "$RUN/ftps.crt")" /etc/ssl/certs/ca-certificates.crt \
        || fail "the certificate did not reach /etc/ssl/certs/ca-certificates.crt" || return 1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt > /dev/null \
        || fail "cert-sync failed" || return 1
}

untrust_cert() {
    [ -e "$CA_FILE" ] || return 0
    say "withdrawing the FTPS certificate's trust"
    rm -f "$CA_FILE"
    update-ca-certificates > /dev/null 2>&1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt > /dev/null || true
}

start_vsftpd() {
    local port="$1" conf="$RUN/vsftpd-$1.conf" pidfile="$RUN/vsftpd-$1.pid" pid
    if pid="$(our_pid "$pidfile" "$VSFTPD" "$conf")"; then
        say "vsftpd 127.0.0.1:$port already running (pid $pid)"
        return 0
    fi
    listening "$port" && { fail "port $port is already taken by another process"; return 1; }
    start-stop-daemon --start --background --make-pidfile --pidfile "$pidfile" \
        --output "$RUN/vsftpd-$port.out" --exec "$VSFTPD" -- "$conf" || return 1
    wait_listening "$port" || { cat "$RUN/vsftpd-$port.out" >&2; fail "vsftpd on $port did not start"; return 1; }
    say "vsftpd 127.0.0.1:$port started (pid $(cat "$pidfile"))"
}

start_sshd() {
    local pid
    if pid="$(our_pid "$RUN/sshd.pid" "$SSHD" "$RUN/sshd_config")"; then
        say "sshd 127.0.0.1:$SFTP_PORT already running (pid $pid)"
        return 0
    fi
    listening "$SFTP_PORT" && { fail "port $SFTP_PORT is already taken by another process"; return 1; }
    install -d -m 755 /run/sshd   # sshd's privilege separation folder
    "$SSHD" -t -f "$RUN/sshd_config" || { fail "sshd refuses $RUN/sshd_config"; return 1; }
    "$SSHD" -f "$RUN/sshd_config" -E "$RUN/sshd.log" || return 1
    wait_listening "$SFTP_PORT" || { tail "$RUN/sshd.log" >&2; fail "sshd did not start"; return 1; }
    say "sshd 127.0.0.1:$SFTP_PORT started (pid $(cat "$RUN/sshd.pid"))"
}

stop_pid() {  # pid file, program, configuration, label
    local pid i
    if pid="$(our_pid "$1" "$2" "$3")"; then
        kill "$pid" 2> /dev/null
        for i in $(seq 50); do
            [ -d "/proc/$pid" ] || break
            sleep 0.1
        done
        [ -d "/proc/$pid" ] && kill -9 "$pid" 2> /dev/null
        say "$4 stopped"
    fi
    rm -f "$1"
}

# Lists ID/, then uploads, reads back and deletes a file in LOG/, with curl, in each mode.
verify() {
    local probe="$RUN/probe.txt" name="servers-check-$$.txt" ok=0 mode url opts got
    echo "GENEVA server check $(date)" > "$probe"
    local -a modes=(
        "FTP|ftp://127.0.0.1:$FTP_PORT|"
        "FTP+AUTH TLS|ftp://127.0.0.1:$FTP_PORT|--ssl-reqd --cacert $RUN/ftps.crt"
        "FTPS implicit|ftps://127.0.0.1:$FTPS_PORT|--cacert $RUN/ftps.crt"
        "SFTP|sftp://127.0.0.1:$SFTP_PORT|--insecure"
    )
    local entry
    for entry in "${modes[@]}"; do
        IFS='|' read -r mode url opts <<< "$entry"
        local c=(curl -sS --max-time 20 -u "$ACCOUNT:$PASSWORD" $opts)
        local del="DELE LOG/$name"
        [ "$mode" = SFTP ] && del="rm /LOG/$name"
        if "${c[@]}" -o /dev/null "$url/ID/" \
            && "${c[@]}" -T "$probe" "$url/LOG/$name" \
            && got="$("${c[@]}" "$url/LOG/$name")" && [ "$got" = "$(cat "$probe")" ] \
            && "${c[@]}" -o /dev/null -Q "$del" "$url/"; then
            say "check $mode: list, upload, download, delete OK"
        else
            fail "check $mode: FAILED"
            ok=1
        fi
    done
    rm -f "$probe"
    return $ok
}

start() {
    local rc=0
    command -v "$VSFTPD" > /dev/null || { fail "vsftpd is not installed (apt-get install vsftpd)"; return 1; }
    command -v "$SSHD" > /dev/null || { fail "sshd is not installed (apt-get install openssh-server)"; return 1; }
    command -v cert-sync > /dev/null || { fail "cert-sync is not installed (apt-get install ca-certificates-mono)"; return 1; }
    setup_account || { fail "could not set up the account $ACCOUNT"; return 1; }
    setup_keys || { fail "could not make the certificate or host key"; return 1; }
    write_configs
    trust_cert || return 1
    start_vsftpd "$FTP_PORT" || return 1
    start_vsftpd "$FTPS_PORT" || return 1
    start_sshd || return 1
    verify || rc=1
    if [ -f "$AGENTS" ]; then
        bash "$AGENTS" start || rc=1
    fi
    cat <<EOF
servers: account $ACCOUNT / password $PASSWORD, root $ROOT
servers:   FTP and explicit TLS (AUTH TLS)  127.0.0.1:$FTP_PORT
servers:   implicit SSL (FTPS)              127.0.0.1:$FTPS_PORT
servers:   SFTP                             127.0.0.1:$SFTP_PORT
servers:   FTPS certificate $RUN/ftps.crt (CN and IP SAN 127.0.0.1, trusted by Mono)
EOF
    return $rc
}

stop() {
    [ -f "$AGENTS" ] && bash "$AGENTS" stop
    stop_pid "$RUN/vsftpd-$FTP_PORT.pid" "$VSFTPD" "$RUN/vsftpd-$FTP_PORT.conf" "vsftpd 127.0.0.1:$FTP_PORT"
    stop_pid "$RUN/vsftpd-$FTPS_PORT.pid" "$VSFTPD" "$RUN/vsftpd-$FTPS_PORT.conf" "vsftpd 127.0.0.1:$FTPS_PORT"
    stop_pid "$RUN/sshd.pid" "$SSHD" "$RUN/sshd_config" "sshd 127.0.0.1:$SFTP_PORT"
    untrust_cert
    rm -f "$PAM_FILE"
    return 0
}

status() {
    local pid port
    for port in $FTP_PORT $FTPS_PORT; do
        if pid="$(our_pid "$RUN/vsftpd-$port.pid" "$VSFTPD" "$RUN/vsftpd-$port.conf")"; then
            say "vsftpd 127.0.0.1:$port running (pid $pid)"
        else
            say "vsftpd 127.0.0.1:$port stopped"
        fi
    done
    if pid="$(our_pid "$RUN/sshd.pid" "$SSHD" "$RUN/sshd_config")"; then
        say "sshd 127.0.0.1:$SFTP_PORT running (pid $pid)"
    else
        say "sshd 127.0.0.1:$SFTP_PORT stopped"
    fi
    [ -f "$AGENTS" ] && bash "$AGENTS" status
    return 0
}

[ "$(id -u)" = 0 ] || { fail "run as root"; exit 1; }
case "${1:-}" in
    start) start ;;
    stop) stop ;;
    status) status ;;
    *) echo "usage: $0 start|stop|status" >&2; exit 2 ;;
esac
