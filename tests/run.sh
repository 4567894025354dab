#!/usr/bin/env bash
# Lance les tests du programme sous Xvfb, comme ses utilisateurs le lancent : culture française,
# chemins Windows acceptés par Mono, et un dossier personnel neuf (registre de Mono compris).
set -euo pipefail
cd "$(dirname "$0")/Collector.Tests/bin/Debug/net48"
export HOME="$(mktemp -d)" LANG=fr_FR.UTF-8 MONO_IOMAP=all
exec timeout -k 10 1800 xvfb-run -a -s "-screen 0 1600x1000x24" mono Collector.Tests.exe -parallelMode none "$@"
