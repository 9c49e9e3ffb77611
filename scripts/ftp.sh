#!/bin/bash
# Head office on loopback: an FTP server (Debian's python3-pyftpdlib) on 127.0.0.1, port $1 (21),
# user store/store, serving run/ftp with the folders the program sends to and fetches from.
PORT=${1:-21}
ROOT=${2:-$(cd "$(dirname "$0")/.." && pwd)/run/ftp}
mkdir -p "$ROOT"/{StoreUp,StoreGet,StoreSS,StoreDD}
# Head office's server takes folder names without regard to case (the test script says Storedd).
ln -sfn StoreDD "$ROOT/Storedd"
exec /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p "$PORT" -w -d "$ROOT" -u store -P store
