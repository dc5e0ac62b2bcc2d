#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb, against the SQL Server stand-in
# started here on a fresh database. Ends with the line "N passed, N failed".
set -uo pipefail
# The program is written for Brazilian Portuguese (dates dd/MM/yyyy, decimal comma).
export LANG=pt_BR.UTF-8
raiz=$(cd "$(dirname "$0")" && pwd)
cd "$raiz"
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q || exit 1
dotnet build tests/GeraXML.Tests.vbproj -nologo -v q || exit 1
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472" -name xunit.console.exe | head -1)
tmp=$(mktemp -d)
porta=${GERAXML_PORTA:-14330}
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port "$porta" --database "$tmp/Folha.db" \
  --schema src/BancoFolha.sql --seed stubs/SqlServer/Exemplo.sql > "$tmp/sqlserver.log" 2>&1 &
servidor=$!
trap 'kill $servidor 2>/dev/null; rm -rf "$tmp"' EXIT
for i in $(seq 100); do grep -q listening "$tmp/sqlserver.log" && break; sleep 0.2; done
# The program's registry settings (SaveSetting) and output go to a home of their own.
mkdir -p "$tmp/home" && cd "$tmp"
TMPDIR="$tmp" HOME="$tmp/home" GERAXML_PORTA=$porta PATH="$raiz/stubs:$PATH" timeout 1800 xvfb-run -a \
  mono "$runner" "$raiz/tests/bin/Debug/net48/GeraXML.Tests.dll" -noappdomain -parallel none 2>&1 | tee "$tmp/xunit.log"
linha=$(grep -E "Total: [0-9]+" "$tmp/xunit.log" | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$linha"); total=${total:-0}
erros=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$linha"); erros=${erros:-0}
falhas=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$linha"); falhas=${falhas:-0}
pulados=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$linha"); pulados=${pulados:-0}
echo "$((total - falhas - erros - pulados)) passed, $((falhas + erros)) failed"
[ -n "$linha" ] && [ "$((falhas + erros))" -eq 0 ] && [ "$total" -gt 0 ]
