#!/bin/sh
# Starts the example: builds the example host and the stand-in service, makes the certificate, starts the
# service on https://localhost:8443 for the account demo / secret in the background, runs the example host
# (language eng, est or rus; eng by default) and stops the service.
set -e
cd "$(dirname "$0")/.."
dotnet build stubs/ImporterService/ImporterService.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build stubs/ExampleHost/ExampleHost.vbproj -nologo -v q -clp:ErrorsOnly
sh stubs/make-cert.sh 8443
mono stubs/ImporterService/bin/Debug/net48/ImporterService.exe 8443 demo secret &
trap "kill $!" EXIT
sleep 1
MONO_IOMAP=all mono stubs/ExampleHost/bin/Debug/net48/ExampleHost.exe "${1:-eng}"
