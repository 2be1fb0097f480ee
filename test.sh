#!/bin/bash
# Builds everything and runs the tests, with the stub server's host names pointed at this machine,
# the GBK locale that Chinese input needs and a virtual display for the forms.
cd "$(dirname "$0")"
bash stubs/hosts.sh
dotnet build -v q -nologo tests/Tests.vbproj || exit 1
LANG=zh_CN.GBK LC_ALL=zh_CN.GBK MONO_IOMAP=all xvfb-run -a mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/Tests.dll -parallel none
