#!/bin/bash
# Starts Dovecot (IMAP, POP3, LMTP) and Postfix (SMTP) on 127.0.0.1 for tests and tries,
# every file under one state folder. Usage: start.sh [statedir]   (stop with stop.sh [statedir])
set -e
mkdir -p "${1:-/tmp/emlp-mail}"
S=$(cd "${1:-/tmp/emlp-mail}" && pwd)
HERE=$(cd "$(dirname "$0")" && pwd)
PORTS="25 587 465 143 993 110 995"
USERS="user1:pass1 user2:pass2"
for u in isoft1 isoft2 msg1 msg2 prof1 prof2 serv1 serv2 cfg1 cfg2; do USERS="$USERS $u:${u}pw"; done

alive() { # pid is running and not a zombie
  local st; st=$(sed 's/.*) //' "/proc/$1/stat" 2>/dev/null) && [ -n "$1" ] && [ "${st%% *}" != Z ]
}
pids() { cat "$S/dovecot/run/master.pid" 2>/dev/null || true; tr -d ' ' 2>/dev/null < "$S/postfix/queue/pid/master.pid" || true; }
listening() { grep -q " 0100007F:$(printf %04X $1) 00000000:0000 0A " /proc/net/tcp; }  # 127.0.0.1:port LISTEN
facts() {
  echo "Mail servers on 127.0.0.1 (state in $S):"
  echo "  SMTP 25 (plain, STARTTLS may), 587 (STARTTLS + AUTH), 465 (SSL + AUTH)"
  echo "  IMAP 143 (STARTTLS), 993 (SSL); POP3 110 (STLS), 995 (SSL)"
  echo "  Certificate: $S/cert.pem ($(openssl x509 -noout -subject -in "$S/cert.pem"))"
  echo "  Users (login = address, mail to it lands in its INBOX):"
  for up in $USERS; do echo "    ${up%%:*}@profiler.test / ${up#*:}"; done
}

up=yes
n=0; for pid in $(pids); do alive $pid && n=$((n+1)); done; [ $n = 2 ] || up=
for p in $PORTS; do listening $p || up=; done
if [ -n "$up" ]; then echo "Already running."; facts; exit 0; fi
[ $n = 0 ] || bash "$HERE/stop.sh" "$S"
for p in $PORTS; do
  if listening $p; then echo "Port $p is taken by another process; stop it first." >&2; exit 1; fi
done

# Packages
need=
for p in postfix dovecot-imapd dovecot-pop3d dovecot-lmtpd openssl ca-certificates-mono; do
  dpkg-query -W -f='${Status}' $p 2>/dev/null | grep -q 'ok installed' || need="$need $p"
done
if [ -n "$need" ]; then
  echo "postfix postfix/main_mailer_type select No configuration" | debconf-set-selections
  [ -e /usr/sbin/policy-rc.d ] || { printf '#!/bin/sh\nexit 101\n' > /usr/sbin/policy-rc.d; chmod +x /usr/sbin/policy-rc.d; tmp_policy=1; }
  DEBIAN_FRONTEND=noninteractive apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $need
  [ -z "$tmp_policy" ] || rm -f /usr/sbin/policy-rc.d
fi

# Folders (every parent must be reachable by postfix, dovecot and mail)
mkdir -p "$S/log" "$S/mail" "$S/dovecot" "$S/postfix/etc" "$S/postfix/queue"
chmod 755 "$S" "$S/log"
chown mail:mail "$S/mail"
d=$S; while [ "$d" != / ]; do d=$(dirname "$d"); chmod o+x "$d"; done

# Certificate: a new subject for each new certificate (cert-sync drops one whose subject it knows)
if [ ! -s "$S/cert.pem" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout "$S/key.pem" -out "$S/cert.pem" \
    -subj "/CN=emlp-mail-$(hostname)-$(date +%s)-$$" \
    -addext "subjectAltName=DNS:localhost,DNS:$(hostname),IP:127.0.0.1,DNS:127.0.0.1" \
    -addext "basicConstraints=critical,CA:TRUE" 2>/dev/null
  chmod 600 "$S/key.pem"
fi
if ! cmp -s "$S/cert.pem" /usr/local/share/ca-certificates/emlp-mail.crt; then
  cp "$S/cert.pem" /usr/local/share/ca-certificates/emlp-mail.crt
  update-ca-certificates >/dev/null
fi

# Users
: > "$S/users"; : > "$S/postfix/etc/vmailbox"
for up in $USERS; do
  echo "${up%%:*}@profiler.test:{PLAIN}${up#*:}::::::" >> "$S/users"
  echo "${up%%:*}@profiler.test ok" >> "$S/postfix/etc/vmailbox"
done
chmod 644 "$S/users"

cat > "$S/dovecot.conf" <<EOF
base_dir = $S/dovecot/run
state_dir = $S/dovecot/state
log_path = $S/log/dovecot.log
protocols = imap pop3 lmtp
listen = 127.0.0.1
ssl = yes
ssl_cert = <$S/cert.pem
ssl_key = <$S/key.pem
ssl_dh = </usr/share/dovecot/dh.pem
disable_plaintext_auth = no
auth_mechanisms = plain login
auth_failure_delay = 0
first_valid_uid = 8
mail_location = maildir:~/Maildir
namespace inbox {
  inbox = yes
  separator = /
}
# no delay after a failed login: the first passdb only adds nodelay, kept when the next one fails
passdb {
  driver = static
  args = nopassword=y noauthenticate=y nodelay=y
}
passdb {
  driver = passwd-file
  args = $S/users
}
userdb {
  driver = passwd-file
  args = $S/users
  default_fields = uid=mail gid=mail home=$S/mail/%u
}
service anvil {
  unix_listener anvil-auth-penalty {
    mode = 0
  }
}
service imap-login {
  inet_listener imap {
    port = 143
  }
  inet_listener imaps {
    port = 993
    ssl = yes
  }
}
service pop3-login {
  inet_listener pop3 {
    port = 110
  }
  inet_listener pop3s {
    port = 995
    ssl = yes
  }
}
service lmtp {
  unix_listener lmtp-postfix {
    mode = 0600
    user = postfix
  }
}
service auth {
  unix_listener auth-postfix {
    mode = 0600
    user = postfix
  }
}
EOF

cat > "$S/postfix/etc/main.cf" <<EOF
compatibility_level = 3.6
queue_directory = $S/postfix/queue
data_directory = $S/postfix/data
maillog_file = $S/log/postfix.log
maillog_file_prefixes = $S/log
myhostname = mail.profiler.test
mydestination =
inet_interfaces = 127.0.0.1
inet_protocols = ipv4
mynetworks = 127.0.0.0/8
alias_maps =
alias_database =
biff = no
virtual_mailbox_domains = profiler.test
virtual_mailbox_maps = texthash:$S/postfix/etc/vmailbox
virtual_transport = lmtp:unix:$S/dovecot/run/lmtp-postfix
default_transport = discard
relay_transport = discard
local_transport = discard
smtpd_tls_cert_file = $S/cert.pem
smtpd_tls_key_file = $S/key.pem
smtpd_tls_security_level = may
smtpd_sasl_type = dovecot
smtpd_sasl_path = $S/dovecot/run/auth-postfix
smtpd_sasl_auth_enable = yes
smtpd_relay_restrictions = permit_mynetworks, permit_sasl_authenticated, reject_unauth_destination
EOF
auth="-o smtpd_tls_auth_only=yes -o smtpd_client_restrictions=permit_sasl_authenticated,reject"
cat > "$S/postfix/etc/master.cf" <<EOF
127.0.0.1:25  inet n - n - - smtpd
127.0.0.1:587 inet n - n - - smtpd -o syslog_name=postfix/submission -o smtpd_tls_security_level=encrypt $auth
127.0.0.1:465 inet n - n - - smtpd -o syslog_name=postfix/submissions -o smtpd_tls_wrappermode=yes $auth
pickup    unix n - n 60 1 pickup
cleanup   unix n - n - 0 cleanup
qmgr      unix n - n 300 1 qmgr
tlsmgr    unix - - n 1000? 1 tlsmgr
rewrite   unix - - n - - trivial-rewrite
bounce    unix - - n - 0 bounce
defer     unix - - n - 0 bounce
trace     unix - - n - 0 bounce
verify    unix - - n - 1 verify
flush     unix n - n 1000? 0 flush
proxymap  unix - - n - - proxymap
proxywrite unix - - n - 1 proxymap
smtp      unix - - n - - smtp
relay     unix - - n - - smtp
showq     unix n - n - - showq
error     unix - - n - - error
retry     unix - - n - - error
discard   unix - - n - - discard
local     unix - n n - - local
virtual   unix - n n - - virtual
lmtp      unix - - n - - lmtp
anvil     unix - - n - 1 anvil
scache    unix - - n - 1 scache
postlog   unix-dgram n - n - 1 postlogd
EOF

# Postfix waits until freshly written files are about 2 s old: age them
touch -d '-1 minute' "$S"/postfix/etc/*
# Start, stdio detached (a pipe reading this script must close)
: > "$S/log/start.log"
dovecot -c "$S/dovecot.conf" </dev/null >>"$S/log/start.log" 2>&1 || { cat "$S/log/start.log" >&2; exit 1; }
postfix -c "$S/postfix/etc" start </dev/null >>"$S/log/start.log" 2>&1 || { cat "$S/log/start.log" "$S/log/postfix.log" >&2; exit 1; }
for i in $(seq 100); do
  ok=yes; for p in $PORTS; do listening $p || ok=; done
  [ -n "$ok" ] && break
  [ $i = 100 ] && { echo "Mail servers did not come up; see $S/log" >&2; exit 1; }
  sleep 0.2
done
facts
