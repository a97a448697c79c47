#!/usr/bin/env bash
# Starts the exchange stand-in (seeded from stubs/ExchangeStandIn/seed.txt) and the licence
# stand-in on 127.0.0.1, and the program under Xvfb with its exchange and licence addresses
# pointed at them: the program runs from a copy of its build whose .config names this machine.
# Ports: EXCHANGE_PORT (default 18080; its stream service takes the next port) and LICENCE_PORT
# (default 18082). The stand-ins write each request they answer to this terminal and stop when
# the program closes.
set -euo pipefail
cd "$(dirname "$0")/.."
exchange_port="${EXCHANGE_PORT:-18080}"
licence_port="${LICENCE_PORT:-18082}"
for p in 007_BettingAssistant/src/BettingAssistant.vbproj stubs/ExchangeStandIn/ExchangeStandIn.vbproj stubs/LicenceStandIn/LicenceStandIn.vbproj; do
    dotnet build "$p" -nologo -v q >/dev/null
done
run="$(mktemp -d)"
cp -r 007_BettingAssistant/src/bin/Debug/. "$run/"
sed -e "s#https://[a-z.-]*betfair[a-z.]*/#http://127.0.0.1:$exchange_port/#" \
    -e "s#tls://[a-z.-]*betfair[a-z.]*:443#tcp://127.0.0.1:$((exchange_port + 1))#" \
    -e "s#https://www.launcher-service.example/#http://127.0.0.1:$licence_port/#" \
    007_BettingAssistant/src/bin/Debug/BettingAssistant.exe.config > "$run/BettingAssistant.exe.config"
mono stubs/ExchangeStandIn/bin/Debug/ExchangeStandIn.exe "$exchange_port" stubs/ExchangeStandIn/seed.txt &
exchange_pid=$!
mono stubs/LicenceStandIn/bin/Debug/LicenceStandIn.exe "$licence_port" &
licence_pid=$!
trap 'kill "$exchange_pid" "$licence_pid" 2>/dev/null; rm -rf "$run"' EXIT
sleep 2
MONO_IOMAP=all xvfb-run -a mono "$run/BettingAssistant.exe"
