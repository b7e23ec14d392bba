#!/usr/bin/env bash
# Starts the SQL Server stand-in on 127.0.0.1:14330 (on the first start it creates data/DatenExport.db
# from the schema scripts) and the host stand-in with the plug-in.
# Usage: ./start.sh [project file]    default stubs/Host/Projekt.xml (admin); stubs/Host/Benutzer.xml: a plain user
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build DatenExport.slnx -nologo -v q
projekt=$(realpath "${1:-stubs/Host/Projekt.xml}")
mkdir -p data
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 14330 data/DatenExport.db src/DatenExport.sql stubs/TORTERIO/Host.sql > data/server.log &
server=$!
trap 'kill $server' EXIT
until grep -q '^ready' data/server.log; do kill -0 $server || exit 1; sleep 0.2; done
mono stubs/Host/bin/Debug/net48/Host.exe "$projekt"
