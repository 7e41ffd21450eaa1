#!/bin/bash
# Builds everything and runs every test. Forms open under Xvfb.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build NortaLor.sln
xvfb-run -a dotnet test NortaLor.sln --no-build
