#!/usr/bin/python3
# A stand-in for a GSM modem on a serial port (InvioSms cSms): a pseudo-terminal reached under
# the port name PORT (a link such as /dev/ttyUSB5, so it is listed among the serial ports), answering
# the AT commands of SMS text mode and appending each message it is given to RECORD as a JSON line
# {"number": ..., "text": ...}. Programs opening the port under Mono need LD_PRELOAD=libptyserial.so.
# Usage: gsm_modem.py PORT RECORD
import json, os, pty, re, signal, sys, tty

port, record = sys.argv[1], sys.argv[2]
master, slave = pty.openpty()
tty.setraw(slave)
if os.path.lexists(port):
    os.remove(port)
os.symlink(os.ttyname(slave), port)
signal.signal(signal.SIGTERM, lambda *a: sys.exit(0))

echo, text_mode, number, sent = True, False, None, 0
line, body = b"", b""


def reply(s):
    os.write(master, s.encode("ascii"))


def command(cmd):
    global echo, text_mode, number
    c = cmd.strip().upper()
    if c in ("AT", "ATZ"):
        return "OK"
    if c in ("ATE0", "ATE1"):
        echo = c == "ATE1"
        return "OK"
    m = re.fullmatch(r"AT\+CMGF=([01])", c)
    if m:
        text_mode = m.group(1) == "1"
        return "OK"
    m = re.fullmatch(r'AT\+CMGS="([^"]+)"(,\d+)?', cmd.strip(), re.I)
    if m and text_mode:
        number = m.group(1)
        return None
    return "ERROR"


print("ready", os.ttyname(slave), flush=True)
try:
    while True:
        for b in os.read(master, 1024):
            ch = bytes([b])
            if number is not None:
                if ch == b"\x1a":
                    sent += 1
                    with open(record, "a", encoding="utf-8") as f:
                        f.write(json.dumps({"number": number, "text": body.decode("latin-1")}) + "\n")
                    reply("\r\n+CMGS: %d\r\n\r\nOK\r\n" % sent)
                    number, body = None, b""
                elif ch == b"\x1b":
                    number, body = None, b""
                    reply("\r\nOK\r\n")
                else:
                    body += ch
                continue
            if echo:
                os.write(master, ch)
            if ch == b"\r":
                res = command(line.decode("latin-1"))
                line = b""
                reply("\r\n> " if res is None else "\r\n%s\r\n" % res)
            elif ch != b"\n":
                line += ch
finally:
    if os.path.islink(port):
        os.remove(port)
