#!/usr/bin/env bash
# Starts Gera XML here: builds what is needed, starts the SQL Server stand-in (a new database gets
# the schema and the sample), writes the INI file when absent, puts stubs/ on PATH and runs the
# program under Mono. Arguments: ANO MES FIRMA MOVIMENTO USUARIO (defaults: this month, firm 1,
# movement 1, this user).
set -euo pipefail
# The program is written for Brazilian Portuguese (dates dd/MM/yyyy, decimal comma).
export LANG=pt_BR.UTF-8
raiz=$(cd "$(dirname "$0")" && pwd)
porta=${GERAXML_PORTA:-14330}
dados=${GERAXML_DADOS:-$raiz/dados}
cd "$raiz"
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q >/dev/null
dotnet build src/GeraXML.vbproj -nologo -v q >/dev/null
mkdir -p "$dados"
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port "$porta" --database "$dados/Folha.db" \
  --schema src/BancoFolha.sql --seed stubs/SqlServer/Exemplo.sql > "$dados/sqlserver.log" 2>&1 &
servidor=$!
trap 'kill $servidor 2>/dev/null' EXIT
for i in $(seq 100); do grep -q listening "$dados/sqlserver.log" && break; sleep 0.2; done
# The program reads C:\SyveLio\Folha.ini; under Mono that is one file name in the working folder.
cd "$dados"
[ -f 'C:\SyveLio\Folha.ini' ] || printf '[Folha]\r\nCaminhoBancoDados=%s\r\n' "$dados" > 'C:\SyveLio\Folha.ini'
if [ $# -eq 0 ]; then set -- "$(date +%Y)" "$(date +%-m)" 1 1 "${USER:-usuario}"; fi
PATH="$raiz/stubs:$PATH" mono "$raiz/src/bin/Debug/net48/GeraXML.exe" "$@"
