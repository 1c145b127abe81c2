#!/bin/bash
# Starts the stand-in web service (port 8080) and FTP server (port 2121) on 127.0.0.1, then
# Melvolio. Needs a display: run under xvfb-run -a where there is none.
cd "$(dirname "$0")"
[ -f src/bin/Debug/net48/Melvolio.exe ] || dotnet build src/Melvolio.vbproj -nologo -v q
dotnet build stubs/WebService/WebService.vbproj -nologo -v q >/dev/null
dotnet build stubs/Ftp/Ftp.vbproj -nologo -v q >/dev/null
mono stubs/WebService/bin/Debug/net48/WebService.exe 8080 & web=$!
mono stubs/Ftp/bin/Debug/net48/Ftp.exe 2121 stubs/Ftp/uploads & ftp=$!
trap 'kill $web $ftp 2>/dev/null' EXIT
MONO_IOMAP=all mono src/bin/Debug/net48/Melvolio.exe "$@"
