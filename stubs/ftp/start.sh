#!/usr/bin/env bash
# Stand-in for the update server of the program's update check (ftpdown.vb): Debian's vsftpd on
# 127.0.0.1 with explicit TLS (AUTH TLS), a self-signed certificate that Mono's trust store is
# given, and the one login of ftpdown.vb (user download@files.example, password <FTP_PASSWORD>),
# checked by PAM against a password file (libpam-pwdfile). It serves MVupdate.txt and the two
# program files PellaRix2x32.exe / PellaRix2x64.exe.
#
#   bash stubs/ftp/start.sh [DIR]     (as root; DIR default /tmp/pellarix-ftp)
#
# Needs the Debian packages vsftpd, libpam-pwdfile and openssl.
# Environment: PELLARIX_FTP_PORT (default 2121), PELLARIX_FTP_VERSION (first line of
# MVupdate.txt, default 01.03.2013, later than the program's MeineVersion 10.06.2012).
# The program reaches it with the setting FtpServer = 127.0.0.1:<port> (My.Settings).
# Stop it with: kill $(cat DIR/vsftpd.pid)
set -euo pipefail

dir=${1:-/tmp/pellarix-ftp}
port=${PELLARIX_FTP_PORT:-2121}
version=${PELLARIX_FTP_VERSION:-01.03.2013}
user='download@files.example'
pass='<FTP_PASSWORD>'

mkdir -p "$dir"
# Self-signed certificate for 127.0.0.1
if [ ! -f "$dir/cert.pem" ]; then
	openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=127.0.0.1" \
		-addext "subjectAltName=IP:127.0.0.1" -addext "basicConstraints=critical,CA:TRUE" \
		-keyout "$dir/key.pem" -out "$dir/cert.pem" 2>/dev/null
	chmod 600 "$dir/key.pem"
fi
# Into Mono's trust store of the user who runs the program: the TLS of Mono (BTLS) trusts the
# PEM files of ~/.config/.mono/new-certs/Trust, named by subject hash (what `cert-sync --user`
# writes, without cert-sync's removal of certificates that are not in the given list)
trust="${HOME:-/root}/.config/.mono/new-certs/Trust"
mkdir -p "$trust"
cp "$dir/cert.pem" "$trust/$(openssl x509 -in "$dir/cert.pem" -noout -subject_hash).0"

# Already running (its port answers; a stopped server can stay a zombie for a while): the caller
# has the certificate now, nothing more to do
if [ -f "$dir/vsftpd.pid" ] && (exec 3<>/dev/tcp/127.0.0.1/"$port") 2>/dev/null; then
	echo "ftp stand-in already runs (pid $(cat "$dir/vsftpd.pid"))"
	exit 0
fi

mkdir -p "$dir/root" "$dir/empty"
chmod 755 "$dir" "$dir/root"
chmod 555 "$dir/empty"

# What the update check fetches
printf '%s\r\n' "$version" > "$dir/root/MVupdate.txt"
printf 'PellaRix2x32.exe (Stand-in des Update-Servers)\n' > "$dir/root/PellaRix2x32.exe"
printf 'PellaRix2x64.exe (Stand-in des Update-Servers)\n' > "$dir/root/PellaRix2x64.exe"
chmod 644 "$dir/root/"*

# The one login, by PAM against a password file
printf '%s:%s\n' "$user" "$(openssl passwd -1 "$pass")" > "$dir/passwd"
chmod 644 "$dir/passwd"
cat > /etc/pam.d/pellarix-ftp <<PAM
auth	required	pam_pwdfile.so pwdfile=$dir/passwd
account	required	pam_permit.so
PAM

cat > "$dir/vsftpd.conf" <<CONF
listen=YES
listen_ipv6=NO
listen_address=127.0.0.1
listen_port=$port
background=NO
anonymous_enable=NO
local_enable=YES
guest_enable=YES
guest_username=ftp
local_root=$dir/root
write_enable=NO
pam_service_name=pellarix-ftp
secure_chroot_dir=$dir/empty
seccomp_sandbox=NO
isolate=NO
isolate_network=NO
pasv_enable=YES
pasv_address=127.0.0.1
pasv_min_port=40100
pasv_max_port=40199
ssl_enable=YES
allow_anon_ssl=NO
force_local_logins_ssl=YES
force_local_data_ssl=YES
ssl_tlsv1=YES
ssl_sslv2=NO
ssl_sslv3=NO
require_ssl_reuse=NO
ssl_ciphers=HIGH
rsa_cert_file=$dir/cert.pem
rsa_private_key_file=$dir/key.pem
xferlog_enable=YES
vsftpd_log_file=$dir/vsftpd.log
dual_log_enable=YES
log_ftp_protocol=YES
CONF

vsftpd "$dir/vsftpd.conf" >"$dir/vsftpd.out" 2>&1 &
echo $! > "$dir/vsftpd.pid"
for _ in $(seq 50); do
	if (exec 3<>/dev/tcp/127.0.0.1/"$port") 2>/dev/null; then
		echo "ftp stand-in on 127.0.0.1:$port (pid $(cat "$dir/vsftpd.pid")), files in $dir/root"
		exit 0
	fi
	sleep 0.1
done
echo "ftp stand-in did not start:" >&2
cat "$dir/vsftpd.out" >&2
exit 1
