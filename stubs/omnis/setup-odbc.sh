#!/usr/bin/env bash
# Sets up the stand-in for the Omnis ODBC driver on this machine (as root, after the README's Debian
# packages): the driver entry "OMNIS ODBC Driver" for unixODBC, pointing at Debian's SQLite ODBC
# driver; its key in Mono's registry, which the export tool checks; and the FILEDSN= library
# (filedsn.c) that Mono uses in place of libodbc.so.2.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
driver=$(dpkg -L libsqliteodbc | grep '/libsqlite3odbc\.so$')
printf '[OMNIS ODBC Driver]\nDescription=Stand-in for the Omnis ODBC driver (SQLite datafiles)\nDriver=%s\n' "$driver" > /tmp/omnis-odbc-driver.ini
odbcinst -i -d -r < /tmp/omnis-odbc-driver.ini >/dev/null
gcc -shared -fPIC -o /usr/local/lib/libomnisfiledsn.so "$here/filedsn.c" -Wl,--no-as-needed -lodbc -ldl
home=${HOME:-$(getent passwd "$(id -u)" | cut -d: -f6)}
mkdir -p "$home/.mono"
cat > "$home/.mono/config" <<CONFIG
<configuration>
  <dllmap dll="libodbc.so.2" target="/usr/local/lib/libomnisfiledsn.so"/>
</configuration>
CONFIG
csharp -e 'Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBCINST.INI\Omnis ODBC Driver").Close();'
