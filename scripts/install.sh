#!/usr/bin/env bash
# Installs what the site and its tests need: Mono's ASP.NET behind nginx, PostgreSQL, and Chromium for browser tests.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get update -q
apt-get install -y -q --no-install-recommends mono-runtime mono-fastcgi-server4 libmono-system-web4.0-cil \
  libmono-system-web-extensions4.0-cil libmono-system-data4.0-cil nginx-light postgresql curl chromium chromium-driver
