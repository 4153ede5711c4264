#!/usr/bin/env bash
# Installs what the program needs, builds it and its WebLink stand-in, starts Firebird and the
# mail server, and lays out a root folder for the program: bash scripts/setup.sh ROOT
set -eu
root=$(realpath -m "${1:?usage: setup.sh ROOT}")/
cd "$(dirname "$0")/.."
export DEBIAN_FRONTEND=noninteractive
missing=""
for package in mono-complete firebird3.0-server p7zip-full xvfb python3-aiosmtpd; do
  dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then apt-get update -qq && apt-get install -y -qq $missing >/dev/null; fi

dotnet build -v q -nologo tests >/dev/null
dotnet build -v q -nologo stubs/WebLink >/dev/null

# Firebird 3 with the SYSDBA password that openDB uses, listening on localhost:3050.
if ! pgrep -x fbguard >/dev/null; then
  echo "alter user sysdba password 'YOUR_DB_PASSWORD'; commit;" |
    isql-fb -q -user SYSDBA /var/lib/firebird/3.0/system/security3.fdb
  mkdir -p /run/firebird3.0 && chown firebird:firebird /run/firebird3.0
  su -s /bin/sh firebird -c "/usr/sbin/fbguard -daemon -forever" </dev/null >/dev/null 2>&1
  for _ in $(seq 30); do (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break; sleep 1; done
fi
# openDB opens ROOT & "DorroTo\WebLink\System.3\_WEBLINK.FDB": an alias of that name.
alias="${root}DorroTo\\WebLink\\System.3\\_WEBLINK.FDB"
database=/var/lib/firebird/3.0/data/reports_$(printf %s "$root" | md5sum | cut -c1-12).fdb
grep -qF "$alias = " /etc/firebird/3.0/databases.conf || echo "$alias = $database" >> /etc/firebird/3.0/databases.conf
if [ ! -f "$database" ]; then
  { echo "create database 'localhost:$database';"; cat src/schema.sql; } |
    isql-fb -q -user SYSDBA -password YOUR_DB_PASSWORD
fi

# The root folder: the service folder, 7-Zip where the program looks for it, and WebLink.
mkdir -p "${root}DorroTo/EmailCSV Service" "${root}DorroTo/WebLink" "${root}7-Zip"
ln -sf "$(command -v 7z)" "${root}7-Zip/7z.exe"
if [ ! "${root}DorroTo/WebLink.exe" -nt stubs/WebLink/bin/Debug/net48/WebLink.exe ]; then
  rm -f "${root}DorroTo/WebLink.exe"
  mkbundle --simple --machine-config /etc/mono/4.5/machine.config --config /etc/mono/config \
    -o "${root}DorroTo/WebLink.exe" stubs/WebLink/bin/Debug/net48/WebLink.exe >/dev/null
fi

# Mail: every message the program sends is printed to /tmp/aiosmtpd.log.
if ! pgrep -f "aiosmtpd -n -l 127.0.0.1:2525" >/dev/null; then
  nohup /usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:2525 >>/tmp/aiosmtpd.log 2>&1 &
  for _ in $(seq 30); do (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null && break; sleep 1; done
fi
