#!/usr/bin/env bash
# Builds everything, starts what the tests need (Xvfb, the SQL Server stand-in, an SMTP server),
# runs all the tests, stops what it started and ends with "N passed, N failed".
# Its exit code is the tests' own.
cd "$(dirname "$0")"
export MONO_IOMAP=all
export GERAL_SQL_PORTA=${GERAL_SQL_PORTA:-14330} GERAL_SQL_SENHA=${GERAL_SQL_SENHA:-Senha#2026}
export GERAL_SMTP_PORTA=${GERAL_SMTP_PORTA:-2525}
dados=$(mktemp -d)
export GERAL_MAILDIR=$dados/maildir
pids=
trap 'for p in $pids; do kill -- -$p 2>/dev/null; done; rm -rf "$dados"' EXIT

dotnet build Geral.slnx -v q -nologo -clp:ErrorsOnly || exit 1
setsid dotnet run --no-build --project stubs/SqlServer -- "$GERAL_SQL_PORTA" "$dados/sql" sa "$GERAL_SQL_SENHA" >"$dados/sql.log" 2>&1 &
pids="$pids $!"
setsid /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$GERAL_SMTP_PORTA" -c aiosmtpd.handlers.Mailbox "$GERAL_MAILDIR" >"$dados/smtp.log" 2>&1 &
pids="$pids $!"
for i in $(seq 60); do grep -q listening "$dados/sql.log" && break; sleep 1; done

xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests --no-build --blame-hang-timeout 60s 2>&1 | tee "$dados/test.log"
rc=${PIPESTATUS[0]}
awk '/(Passed|Failed)! +- +Failed:/ { gsub(",", ""); f += $4; p += $6; n++ }
     END { if (!n) f = 1; print p + 0 " passed, " f + 0 " failed" }' "$dados/test.log"
exit $rc
