#!/usr/bin/env bash
# Installs what a fresh machine lacks to build, test and run Teldalor (Debian packages).
set -euo pipefail
pkgs="mono-complete xvfb xauth libgdiplus socat libhidapi-hidraw0 gcc make fonts-liberation"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
  $SUDO apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y -qq $missing
fi
