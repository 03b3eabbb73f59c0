#!/usr/bin/env bash
# Builds Country Day Tracker and the travel server stand-in (stubs/travelapi), starts the stand-in
# on 127.0.0.1, runs the program pointed at it through the apiurl setting of its built config, and
# stops the stand-in when the program closes.
set -e
cd "$(dirname "$0")"
port=${TRAVELAPI_PORT:-5080}
dotnet build stubs/travelapi/travelapi.vbproj -v q -nologo
dotnet build src/countryapp.vbproj -v q -nologo
app=src/bin/Debug/net48
sed -i "s#key=\"apiurl\" value=\"[^\"]*\"#key=\"apiurl\" value=\"http://127.0.0.1:$port\"#" $app/countryapp.exe.config
mono stubs/travelapi/bin/Debug/net48/travelapi.exe "http://127.0.0.1:$port/" &
server=$!
trap 'kill $server' EXIT
until (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 0.2; done
mono $app/countryapp.exe
