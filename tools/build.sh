#!/bin/bash
# Installs what the site needs from Debian's packages when it is missing, then builds it into src/bin/.
set -e
if ! command -v fastcgi-mono-server4 >/dev/null || ! command -v nginx >/dev/null; then
  export DEBIAN_FRONTEND=noninteractive
  apt-get update -q
  apt-get install -y -q mono-fastcgi-server4 nginx-light
fi
dotnet build "$(dirname "$0")/../src/CalneLio.vbproj" -nologo -v q
