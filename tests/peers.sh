# Starts the real peers the tests talk to, each on a free 127.0.0.1 port with its folders in a temp dir:
# FTP and FTPS (python3-pyftpdlib; FTPS takes TLS only), SMTP (python3-aiosmtpd, mails land in a Maildir) and SFTP (OpenSSH sshd,
# login of the local account sftptest, created when missing; needs root). The passwords are blank: the program
# stores them through CodierenUTF, which gives "" while its key is the placeholder, so that is what it sends.
# Source it (`. tests/peers.sh`), then call peers_stop when done. It exports:
#   PEERS_DIR; FTP_PORT FTPS_PORT FTP_USER FTP_PASSWORD FTP_ROOT (both FTP servers share FTP_ROOT);
#   SMTP_PORT SMTP_MAILDIR; SFTP_PORT SFTP_USER SFTP_PASSWORD SFTP_ROOT (absolute path on the SFTP server);
#   XDG_CONFIG_HOME: a Mono certificate store that trusts the FTPS server's certificate (for 127.0.0.1).
PEERS_DIR=$(mktemp -d /tmp/peers.XXXXXX)
chmod 755 "$PEERS_DIR"
_py=/usr/bin/python3
_free_port() { "$_py" -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1",0)); print(s.getsockname()[1])'; }
# The window's SMTP port field ends at 12000, so the SMTP peer takes a port below that.
_free_smtp_port() { "$_py" -c 'import socket, random
for p in random.sample(range(10000, 12000), 2000):
    try: socket.socket().bind(("127.0.0.1", p)); print(p); break
    except OSError: pass'; }
_wait_port() { for _ in $(seq 100); do "$_py" -c "import socket; socket.create_connection(('127.0.0.1',$1),1)" 2>/dev/null && return 0; sleep 0.1; done; echo "peers.sh: port $1 did not open" >&2; return 1; }

export PEERS_DIR FTP_USER=ftptest FTP_PASSWORD= FTP_ROOT="$PEERS_DIR/ftp" SMTP_MAILDIR="$PEERS_DIR/mail"
export SFTP_USER=sftptest SFTP_PASSWORD= SFTP_ROOT="$PEERS_DIR/sftp" XDG_CONFIG_HOME="$PEERS_DIR/xdg"
export FTP_PORT=$(_free_port) FTPS_PORT=$(_free_port) SMTP_PORT=$(_free_smtp_port) SFTP_PORT=$(_free_port)
mkdir -p "$FTP_ROOT" "$SFTP_ROOT" "$XDG_CONFIG_HOME"

# FTPS certificate for 127.0.0.1, made trusted for Mono through the store under XDG_CONFIG_HOME.
openssl req -x509 -newkey rsa:2048 -nodes -days 2 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1 \
  -keyout "$PEERS_DIR/ftps.key" -out "$PEERS_DIR/ftps.crt" 2>/dev/null
cat "$PEERS_DIR/ftps.key" "$PEERS_DIR/ftps.crt" > "$PEERS_DIR/ftps.pem"
cert-sync --quiet --user "$PEERS_DIR/ftps.crt" >/dev/null 2>&1 || echo "peers.sh: cert-sync failed, FTPS is not trusted" >&2

cat > "$PEERS_DIR/ftp.py" <<'PY'
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler, TLS_FTPHandler
from pyftpdlib.servers import FTPServer
port, root, user, pw, pem = int(sys.argv[1]), sys.argv[2], sys.argv[3], sys.argv[4], sys.argv[5] if len(sys.argv) > 5 else ""
auth = DummyAuthorizer(); auth.add_user(user, pw, root, perm="elradfmwMT")
h = FTPHandler
if pem:
    h = TLS_FTPHandler; h.certfile = pem; h.tls_control_required = h.tls_data_required = True
h.authorizer = auth; h.passive_ports = range(40000, 50000)
FTPServer(("127.0.0.1", port), h).serve_forever()
PY
"$_py" "$PEERS_DIR/ftp.py" "$FTP_PORT" "$FTP_ROOT" "$FTP_USER" "$FTP_PASSWORD" >"$PEERS_DIR/ftp.log" 2>&1 &
echo $! > "$PEERS_DIR/ftp.pid"
"$_py" "$PEERS_DIR/ftp.py" "$FTPS_PORT" "$FTP_ROOT" "$FTP_USER" "$FTP_PASSWORD" "$PEERS_DIR/ftps.pem" >"$PEERS_DIR/ftps.log" 2>&1 &
echo $! > "$PEERS_DIR/ftps.pid"
"$_py" -m aiosmtpd -n -l "127.0.0.1:$SMTP_PORT" -c aiosmtpd.handlers.Mailbox "$SMTP_MAILDIR" >"$PEERS_DIR/smtp.log" 2>&1 &
echo $! > "$PEERS_DIR/smtp.pid"

if [ "$(id -u)" = 0 ]; then
  id "$SFTP_USER" >/dev/null 2>&1 || useradd -M -d /nonexistent -s /usr/sbin/nologin "$SFTP_USER"
  passwd -d "$SFTP_USER" >/dev/null
  chown "$SFTP_USER" "$SFTP_ROOT"
  mkdir -p /run/sshd
  ssh-keygen -q -t ed25519 -N "" -f "$PEERS_DIR/host_ed25519"
  ssh-keygen -q -t rsa -b 2048 -N "" -f "$PEERS_DIR/host_rsa"
  cat > "$PEERS_DIR/sshd_config" <<EOF
Port $SFTP_PORT
ListenAddress 127.0.0.1
HostKey $PEERS_DIR/host_ed25519
HostKey $PEERS_DIR/host_rsa
PidFile $PEERS_DIR/sshd.pid
UsePAM no
PasswordAuthentication yes
PermitEmptyPasswords yes
KbdInteractiveAuthentication no
PubkeyAuthentication no
StrictModes no
AllowUsers $SFTP_USER
Subsystem sftp internal-sftp
ForceCommand internal-sftp
EOF
  /usr/sbin/sshd -D -e -f "$PEERS_DIR/sshd_config" >"$PEERS_DIR/sshd.log" 2>&1 &
  echo $! > "$PEERS_DIR/sshd.pid.bg"
else
  echo "peers.sh: not root, no SFTP peer" >&2; SFTP_PORT=
fi

peers_stop() {
  local f
  for f in "$PEERS_DIR"/*.pid "$PEERS_DIR"/sshd.pid.bg; do [ ! -f "$f" ] || kill "$(cat "$f")" 2>/dev/null || true; done
  rm -rf "$PEERS_DIR"
}
for _p in $FTP_PORT $FTPS_PORT $SMTP_PORT $SFTP_PORT; do _wait_port "$_p"; done
