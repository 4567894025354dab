#!/usr/bin/env bash
# Lance les tests du programme sous Xvfb, comme ses utilisateurs le lancent : culture française,
# chemins Windows acceptés par Mono, et un dossier personnel neuf (registre de Mono compris).
set -euo pipefail
cd "$(dirname "$0")/Collector.Tests/bin/Debug/net48"
export HOME="$(mktemp -d)" LANG=fr_FR.UTF-8 MONO_IOMAP=all
# Mono ne se connecte à l'écran qu'une fois celui-ci joignable : sans cela, une fois sur quelques
# dizaines, il ne l'ouvrait pas (« Could not open display ») et tout l'essai s'arrêtait.
exec timeout -k 10 1800 xvfb-run -a -s "-screen 0 1600x1000x24 -noreset" \
    sh -c 'until xdpyinfo >/dev/null 2>&1; do sleep 0.2; done; exec mono Collector.Tests.exe -parallelMode none "$@"' sh "$@"
