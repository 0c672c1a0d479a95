#!/usr/bin/env bash
# Installs the Debian packages the build, the programs and the tests need (only those missing),
# and starts the services they use. Run as root; safe to run again.
set -euo pipefail
cd "$(dirname "$0")"

PKGS="mono-devel xvfb socat"
missing=""
for p in $PKGS; do
  dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing="$missing $p"
done
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi
