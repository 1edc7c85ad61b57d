#!/usr/bin/env bash
# ./run.sh test  - installs what is missing, builds, starts the stand-ins and runs the tests.
# ./run.sh start - the same set-up, then starts the program (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
state=$root/.run
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

install() {
  if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v gcc >/dev/null \
     || ! command -v xdg-open >/dev/null || ! /usr/bin/python3 -c 'import aiosmtpd' 2>/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth gcc xdg-utils python3-aiosmtpd openssl >/dev/null
  fi
}

build() {
  dotnet build tests/TelvoTix.Tests.vbproj -c Release -v q -nologo | grep -E "error|Warn|Elapsed" || true
  dotnet build stubs/SqlServer/SqlServerStandIn.vbproj -c Release -v q -nologo | grep -E "error|Warn|Elapsed" || true
  test -f src/bin/Release/net48/TelvoTix.exe && test -f tests/bin/Release/net48/TelvoTix.Tests.exe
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
  mkdir -p "$state/mail"
  # SQL Server stand-in (stubs/SqlServer) with the demo catalog that options.ini names.
  service 1433 sqlserver dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll \
    --port 1433 --login telvotix --password demo --catalog StwPh_12345678_2026
  # SMTP server of options.ini; each message is kept in .run/mail (Maildir).
  service 2525 smtp /usr/bin/python3 -m aiosmtpd -n -l localhost:2525 -c aiosmtpd.handlers.Mailbox "$state/mail"
}

install
mkdir -p "$state"
build
services
case "${1:-}" in
  test)
    cd tests/bin/Release/net48
    mkdir -p export c:
    xvfb-run -a -s "-screen 0 1700x1100x24" mono TelvoTix.Tests.exe ;;
  start)
    cd src/bin/Release/net48
    mkdir -p export c:
    if [ -n "${DISPLAY:-}" ]; then exec mono TelvoTix.exe; else exec xvfb-run -a -s "-screen 0 1700x1100x24" mono TelvoTix.exe; fi ;;
  *) echo "usage: ./run.sh test|start"; exit 2 ;;
esac
