#!/usr/bin/env bash
# Builds the library and runs its tests on a clean checkout, installing what it needs first.
set -euo pipefail
cd "$(dirname "$0")"

packages=()
command -v mono >/dev/null 2>&1 || packages+=(mono-complete)
if [ ${#packages[@]} -gt 0 ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends "${packages[@]}"
fi

dotnet test POSPrintJobOrder.slnx
