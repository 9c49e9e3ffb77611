#!/bin/bash
# Writes the program's settings (Mono keeps them under ~/.mono/registry) where none are saved yet:
# the database connection strings and the FTP hosts, all on this machine.
reg="$HOME/.mono/registry/CurrentUser/software/vb and vba program settings"
section() { # app/section name=value ...
  local d="$reg/$1"; shift
  [ -f "$d/values.xml" ] && return
  mkdir -p "$d"
  { echo "<values>"; for kv in "$@"; do echo "<value name=\"${kv%%=*}\" type=\"string\">${kv#*=}</value>"; done; echo "</values>"; } > "$d/values.xml"
}
section sys/id "CNTSTR=Host=127.0.0.1;Port=5432;Username=bk35;Password=bk35;Database=bk35" \
  "IDMENUCNTSTR=Host=127.0.0.1;Port=5432;Username=bk35;Password=bk35;Database=bk35menu"
section bksendbhq/ftp FtpHostIP=127.0.0.1 FtpUserName=store FtpPassword=store SendDir=StoreUp GetDir=StoreGet FtpPort=21 HostIP2=127.0.0.1 FtpPort2=21
