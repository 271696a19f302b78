#!/bin/bash
# Installs what a new machine lacks to build, test and run the project (safe to run twice).
set -e
PKGS="mono-devel mono-csharp-shell libgdiplus xvfb xauth fonts-ipafont-gothic xdg-utils postgresql gcc libx11-dev libxtst-dev vsftpd"
SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
missing=""
for p in $PKGS; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  $SUDO apt-get update -q
  DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y -q $missing
fi
