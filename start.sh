#!/bin/bash
# Builds and starts the program with its stand-ins: the host names pointed at this machine, the
# stub server for WHOIS and the HTTP services, and the GBK locale that Chinese input needs.
cd "$(dirname "$0")"
dotnet build -v q -nologo stubs/StubServer/StubServer.vbproj > /dev/null || exit 1
dotnet build -v q -nologo InputDoCom/InputDoCom.vbproj > /dev/null || exit 1
bash stubs/hosts.sh
mono stubs/StubServer/bin/Debug/net48/StubServer.exe &
server=$!
LANG=zh_CN.GBK LC_ALL=zh_CN.GBK MONO_IOMAP=all mono InputDoCom/bin/Debug/net48/InputDoCom.exe
kill $server
