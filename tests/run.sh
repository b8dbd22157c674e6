#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono on a virtual display.
# Printing tests need a printer: the cups-pdf printer "PDF" is started when it is missing.
set -e
cd "$(dirname "$0")/.."
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 40); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.25; done
if ! lpstat -d 2>/dev/null | grep -q PDF; then
  lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
  lpadmin -d PDF
fi
dotnet build stubs/ModbusRecorder/ModbusRecorder.vbproj -nologo -v q
dotnet build tests/ExSecViewer.Tests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" Tests.dll -noshadow "$@"
