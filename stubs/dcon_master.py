#!/usr/bin/env python3
"""Stand-in for a DCON master, the PC program at the other end of the RS-485 line.

Sends one command with its CR on /dev/ttyS11 (with -c, first appends the DCON checksum: the sum
of the command's characters, modulo 256, as two upper-case hex digits) and prints the reply frame
up to its CR, or says that none came within 2 seconds.
Usage: python3 stubs/dcon_master.py [-c] COMMAND
"""
import os, select, sys, termios, time, tty

args = sys.argv[1:]
checksum = "-c" in args
command = [a for a in args if a != "-c"][0]
if checksum:
    command += "%02X" % (sum(command.encode("ascii")) % 256)

fd = os.open("/dev/ttyS11", os.O_RDWR | os.O_NOCTTY)
tty.setraw(fd)
termios.tcflush(fd, termios.TCIFLUSH)
os.write(fd, (command + "\r").encode("ascii"))

reply = b""
deadline = time.monotonic() + 2
while not reply.endswith(b"\r"):
    left = deadline - time.monotonic()
    if left <= 0 or not select.select([fd], [], [], left)[0]:
        print("no reply within 2 seconds")
        sys.exit(1)
    reply += os.read(fd, 256)
print(reply[:-1].decode("ascii", "replace"))
