#!/usr/bin/env bash
# Builds the program and the stand-in controller, starts the controller on 127.0.0.1:502 and opens
# the program against it, with RemoteHost pointed at 127.0.0.1 (under Xvfb where there is no display).
set -e
cd "$(dirname "$0")"
dotnet build src -v q -nologo
dotnet build stubs/Controller -v q -nologo
app=src/bin/Debug/net48
sed -i 's/10\.0\.0\.103/127.0.0.1/' $app/WindowsApplication1.exe.config
mono stubs/Controller/bin/Debug/net48/Controller.exe &
trap "kill $!" EXIT
if [ -n "$DISPLAY" ]; then mono $app/WindowsApplication1.exe; else xvfb-run -a mono $app/WindowsApplication1.exe; fi
