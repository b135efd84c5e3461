#!/bin/bash
# Builds everything: ./build.sh
# Builds, starts the local servers and runs all tests: ./build.sh test
set -e
cd "$(dirname "$0")"
dotnet build GENEVA.sln -nologo -v q
