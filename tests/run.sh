#!/usr/bin/env bash
# Builds every part, starts the stand-ins on this machine (SQL Server replacement, FTP and SMTP
# servers, Xvfb), runs every test project and ends with one line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
ROOT=$PWD
export BACKEND_SQL_PASSWORD=${BACKEND_SQL_PASSWORD:-Respaldo.2026}
WORK=$(mktemp -d /tmp/backend-tests.XXXX)
export BACKEND_FTP_ROOT=$WORK/ftp BACKEND_SMTP_DIR=$WORK/mail
mkdir -p "$BACKEND_FTP_ROOT" "$BACKEND_SMTP_DIR" "$WORK/sql"

fail=0
for p in License/src License/example Actualizador/src ServiceNORRENO/src NORRENO/src stubs/sqlserver \
         tests/License.Tests tests/Actualizador.Tests tests/Service.Tests tests/NORRENO.Tests; do
  [ -d "$p" ] || continue
  dotnet build "$p" -nologo -v q -clp:ErrorsOnly || fail=1
done
[ $fail = 0 ] || { echo "0 passed, 1 failed (build)"; exit 1; }

PIDS=()
trap 'kill "${PIDS[@]}" 2>/dev/null; wait 2>/dev/null' EXIT
dotnet stubs/sqlserver/bin/Debug/net10.0/SqlServerStub.dll --data "$WORK/sql" --user sa --password "$BACKEND_SQL_PASSWORD" --port 1433 > "$WORK/sql.log" 2>&1 & PIDS+=($!)
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$BACKEND_FTP_ROOT" -u respaldos -P ftp.2026 > "$WORK/ftp.log" 2>&1 & PIDS+=($!)
/usr/bin/python3 tests/Service.Tests/smtp.py 2525 "$BACKEND_SMTP_DIR" > "$WORK/smtp.log" 2>&1 & PIDS+=($!)
for port in 1433 2121 2525; do
  for _ in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done

RUNNER=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0
for t in License Actualizador Service NORRENO; do
  dll=tests/$t.Tests/bin/Debug/net48/$t.Tests.dll
  [ -f "$dll" ] || continue
  (cd "$WORK" && xvfb-run -a mono "$RUNNER" "$ROOT/$dll" -xml "$WORK/$t.xml" -noshadow) || true
  read p f < <(/usr/bin/python3 -c "import sys,xml.etree.ElementTree as E
a=E.parse(sys.argv[1]).getroot().find('assembly') if __import__('os').path.exists(sys.argv[1]) else None
print((int(a.get('passed')),int(a.get('failed'))+int(a.get('errors'))) if a is not None else (0,1))" "$WORK/$t.xml" | tr -d '(),')
  passed=$((passed+p)); failed=$((failed+f))
done
echo "$passed passed, $failed failed"
[ $failed = 0 ]
