#!/bin/sh
# Stand-in for a device on RS232: an echo device on a pseudo-terminal linked at PATH that
# answers each byte with the same byte. SerialPort opens PATH with stubs/libptyioctl.so preloaded.
# Usage: stubs/echo-serial.sh PATH
exec socat PTY,link="$1",raw,echo=0 EXEC:cat
