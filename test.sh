#!/usr/bin/env bash
# Builds the library and runs its tests on a clean checkout, installing what it needs first:
# Mono, and the services of services.sh (MariaDB, CUPS with PDF queues, Xvfb).
set -euo pipefail
cd "$(dirname "$0")"

if ! command -v mono >/dev/null 2>&1; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends mono-complete
fi
. ./services.sh
export MONO_IOMAP=all

dotnet test POSPrintJobOrder.slnx
