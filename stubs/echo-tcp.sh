#!/bin/sh
# Stand-in for a device on TCP/IP: an echo device on 127.0.0.1 that answers each byte with the
# same byte. Usage: stubs/echo-tcp.sh PORT
exec socat TCP-LISTEN:"$1",bind=127.0.0.1,reuseaddr,fork EXEC:cat
