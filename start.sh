#!/usr/bin/env bash
# Builds the client and the stand-in server (stubs/), starts the stand-in on 127.0.0.1:9732 unless
# one listens there already, and starts the client with its Server setting pointed at it.
# Arguments, if any, are the stand-in's news line.
set -e
cd "$(dirname "$0")"
dotnet build -v q -nologo stubs/SkychatServer.vbproj -o build/server
dotnet build -v q -nologo SkychatClient/src/SkychatClient.vbproj -o build/client
sed -i 's|<value>chatserver.example</value>|<value>127.0.0.1</value>|' build/client/SkychatClient.exe.config
if ! (exec 3<>/dev/tcp/127.0.0.1/9732) 2>/dev/null; then
  mono build/server/SkychatServer.exe "$@" &
  sleep 1
fi
exec mono build/client/SkychatClient.exe
