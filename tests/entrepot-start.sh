#!/usr/bin/env bash
# For RemoteDownloadTests: an SSH server on 127.0.0.1:3322 (Debian's openssh-server) with the user
# docentrepot, the files under /mnt/entrepot/<db>, and MariaDB reached on the default port 3306
# (RemoteDownload2 refuses a CurrentIP naming a port). Prints the sshd and socat process ids.
set -eu
Db="$1"; Dump="$2"
mkdir -p /run/sshd /tmp/entrepot /mnt/entrepot/EvrorenPublic "/mnt/entrepot/$Db"
[ -f /tmp/entrepot/host ] || ssh-keygen -q -t ed25519 -f /tmp/entrepot/host -N ''
id docentrepot >/dev/null 2>&1 || useradd -m docentrepot
echo 'docentrepot:Entrepot1' | chpasswd
gzip -c "$Dump" > "/mnt/entrepot/$Db/$Db.tar.gz"
chmod -R a+rX /mnt/entrepot
/usr/sbin/sshd -f /dev/null -p 3322 -o ListenAddress=127.0.0.1 -o HostKey=/tmp/entrepot/host \
  -o PasswordAuthentication=yes -o UsePAM=no -o PidFile=/tmp/entrepot/sshd.pid
socat TCP-LISTEN:3306,bind=127.0.0.1,fork,reuseaddr TCP:127.0.0.1:3308 >/dev/null 2>&1 &
echo $! > /tmp/entrepot/socat.pid
for i in $(seq 1 50); do (exec 3<>/dev/tcp/127.0.0.1/3306) 2>/dev/null && break; sleep 0.1; done
echo "$(cat /tmp/entrepot/sshd.pid) $(cat /tmp/entrepot/socat.pid)"
