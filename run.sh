#!/bin/bash
# bash run.sh [ARGS]  builds OU Passwords and starts it with all it needs: the local domain
#                     (stubs/samba-dc.sh), an SMTP server on 127.0.0.1:$SMTP_PORT that prints each
#                     message to $SMTP_LOG, the stand-ins on PATH, and Xvfb where no display is set.
#                     ARGS go to the program: bash run.sh /RUN is the unattended run.
# bash run.sh test    does the same, then builds and runs all the tests.
# Run it as root: it installs what is missing from Debian's packages, and Mono keeps HKLM in
# /etc/mono/registry.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
export SMTP_PORT=${SMTP_PORT:-8025} SMTP_LOG=${SMTP_LOG:-/tmp/oupasswords-smtp.log}
export SCHEDULED_TASKS_DIR=${SCHEDULED_TASKS_DIR:-/tmp/Tasks} EVENTLOG_DIR=${EVENTLOG_DIR:-/tmp/oupasswords-eventlog}
export MONO_EVENTLOG_TYPE=local:$EVENTLOG_DIR PATH=$ROOT/stubs/path:$PATH

packages="mono-complete libmono-ldap4.0-cil python3-aiosmtpd xvfb xdotool x11-utils"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -q >/dev/null
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $packages >/dev/null
fi

pids=()
trap 'kill "${pids[@]}" 2>/dev/null; bash stubs/samba-dc.sh stop' EXIT
bash stubs/samba-dc.sh start
/usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:$SMTP_PORT >> "$SMTP_LOG" 2>&1 & pids+=($!)
if [ -z "$DISPLAY" ]; then
    export DISPLAY=:57
    Xvfb $DISPLAY -screen 0 1024x768x24 >/dev/null 2>&1 & pids+=($!)
fi
sleep 1

if [ "$1" = test ]; then
    dotnet build -v q tests/OUPasswords.Tests
    mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
        tests/OUPasswords.Tests/bin/Debug/net48/OUPasswords.Tests.dll -noshadow
else
    dotnet build -v q src
    mono src/bin/Debug/net48/OUPasswords.exe "$@"
fi
