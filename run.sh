#!/usr/bin/env bash
# ./run.sh test  - installs what is missing, builds, starts the stand-ins and runs the tests.
# ./run.sh start - the same set-up, then starts the program (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
state=$root/.run
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 STANDIN_STATE=$state

install() {
  if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v gcc >/dev/null \
     || ! command -v xdg-open >/dev/null || ! command -v dillo >/dev/null || ! /usr/bin/python3 -c 'import aiosmtpd' 2>/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth gcc xdg-utils dillo python3-aiosmtpd openssl ca-certificates ca-certificates-mono >/dev/null
  fi
}

build() {
  local project
  for project in tests/TelvoTix.Tests.vbproj stubs/SqlServer/SqlServerStandIn.vbproj stubs/CarrierServices/CarrierServices.vbproj; do
    dotnet build "$project" -c Release -nologo >"$state/build.log" 2>&1 || { grep -E "error" "$state/build.log" | sort -u; return 1; }
  done
}

listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

service() { # port, log name, command...
  local port=$1 name=$2; shift 2
  listening "$port" && return 0
  nohup "$@" >"$state/$name.log" 2>&1 &
  for _ in $(seq 1 100); do listening "$port" && return 0; sleep 0.2; done
  echo "$name did not start:"; cat "$state/$name.log"; return 1
}

services() {
  mkdir -p "$state/mail/new" "$state/mail/cur" "$state/mail/tmp"
  # SQL Server stand-in (stubs/SqlServer) with the demo catalog that options.ini names.
  service 1433 sqlserver dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll \
    --port 1433 --login telvotix --password demo --catalog StwPh_12345678_2026
  # SMTP server of options.ini; each message is kept in .run/mail (Maildir).
  service 2525 smtp /usr/bin/python3 -m aiosmtpd -n -l localhost:2525 -c aiosmtpd.handlers.Mailbox "$state/mail"
  # SMS gateway and tracking services (stubs/CarrierServices): their host names point at this
  # machine, and Mono trusts the stand-in's own certificate authority for the https ones.
  local certs=$state/certs names="api.klikniavolej.cz www.ppl.cz b2c.cpost.cz www.zasilkovna.cz"
  if [ ! -f "$certs/cert.pem" ]; then
    mkdir -p "$certs"
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=TelvoTix stand-in CA" \
      -keyout "$certs/ca.key" -out "$certs/ca.pem" 2>/dev/null
    openssl req -newkey rsa:2048 -nodes -subj "/CN=carrier services stand-in" \
      -keyout "$certs/key.pem" -out "$certs/cert.csr" 2>/dev/null
    echo "subjectAltName=$(printf 'DNS:%s,' $names | sed 's/,$//')" > "$certs/ext"
    openssl x509 -req -in "$certs/cert.csr" -CA "$certs/ca.pem" -CAkey "$certs/ca.key" -CAcreateserial \
      -days 3650 -extfile "$certs/ext" -out "$certs/cert.pem" 2>/dev/null
  fi
  if ! cmp -s "$certs/ca.pem" /usr/local/share/ca-certificates/telvotix-standin.crt; then
    cp "$certs/ca.pem" /usr/local/share/ca-certificates/telvotix-standin.crt
    update-ca-certificates >/dev/null 2>&1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
  fi
  grep -q "TelvoTix stand-ins" /etc/hosts || echo "127.0.0.1 $names # TelvoTix stand-ins" >> /etc/hosts
  service 443 carriers dotnet stubs/CarrierServices/bin/Release/net10.0/CarrierServices.dll --http 80 --https 443 \
    --cert "$certs/cert.pem" --key "$certs/key.pem" --sms-log "$state/sms.log"
}

install
mkdir -p "$state"
build
services
case "${1:-}" in
  test)
    cd tests/bin/Release/net48
    mkdir -p export c:
    xvfb-run -a -s "-screen 0 1920x1200x24" mono TelvoTix.Tests.exe ;;
  start)
    cd src/bin/Release/net48
    mkdir -p export c:
    if [ -n "${DISPLAY:-}" ]; then exec mono TelvoTix.exe; else exec xvfb-run -a -s "-screen 0 1920x1200x24" mono TelvoTix.exe; fi ;;
  *) echo "usage: ./run.sh test|start"; exit 2 ;;
esac
