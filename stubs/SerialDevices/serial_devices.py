#!/usr/bin/python3
# Stand-ins for the serial devices of the driver libraries, each on a pseudo-terminal reached under
# the port name PORT (a link; a name like /dev/ttyUSB5 puts it among Mono's serial ports). Programs
# opening the port under Mono need LD_PRELOAD=stubs/GsmModem/libptyserial.so.
#   d9111 PORT RECORD INBOX [mute]  GSM modem of the D9111 alarm unit (D9111WrapperLib): SMS text mode, the
#       messages of INBOX (lines "phone|body") listed by AT+CMGL and removed by AT+CMGD, each SMS
#       sent appended to RECORD as a JSON line {"number", "text"}; "mute" answers nothing.
#   lorrotec PORT FRAMES [SECONDS]  LORROTEC1400 analyser (PrivoTro): sends the file FRAMES in 22-byte
#       chunks, over and over, one chunk every SECONDS (default 0.05); it reads nothing.
#   sm1w PORT RECORD [mute]  Smart1 Wired bus (Smart1Wired): answers framed requests (STX 1D, L, address,
#       N, command, code, data, inner XOR, outer XOR, ETX 03) with ACK 00 C8 and the value of the
#       code (a VARS_SM1W number; PIC floats for temperatures); writes are appended to RECORD as
#       JSON lines {"address", "code", "data"}.
import json, os, pty, re, signal, struct, sys, time, tty

mode, port = sys.argv[1], sys.argv[2]
args = sys.argv[3:]
master, slave = pty.openpty()
tty.setraw(slave)
if os.path.lexists(port):
    os.remove(port)
os.symlink(os.ttyname(slave), port)
signal.signal(signal.SIGTERM, lambda *a: sys.exit(0))
mute = "mute" in args


def send(data):
    os.write(master, data if isinstance(data, bytes) else data.encode("latin-1"))


def record(path, obj):
    with open(path, "a", encoding="utf-8") as f:
        f.write(json.dumps(obj) + "\n")


def d9111(rec, inbox):
    msgs = {}
    for i, l in enumerate(open(inbox, encoding="latin-1").read().splitlines(), 1):
        if "|" in l:
            msgs[i] = l.split("|", 1)
    number, body, line = None, b"", b""
    while True:
        for b in os.read(master, 1024):
            ch = bytes([b])
            if mute:
                continue
            if number is not None:
                if ch == b"\x1a":
                    record(rec, {"number": number, "text": body.decode("latin-1")})
                    send("\r\n+CMGS: 1\r\n\r\nOK\r\n")
                    number, body = None, b""
                else:
                    body += ch
                continue
            if ch != b"\r":
                line += ch
                continue
            # "END" is written without CR before the next command: the command starts at "AT".
            cmd, line = line.decode("latin-1"), b""
            cmd = cmd[cmd.find("AT"):] if "AT" in cmd else ""
            if not cmd:
                continue
            m = re.fullmatch(r'AT\+CMGS="([^"]+)"', cmd)
            if m:
                number = m.group(1)
                send("\r\n> ")
            elif cmd == 'AT+CMGL="ALL"':
                send("".join('\r\n+CMGL: %d,"REC UNREAD","%s"\r\n%s' % (k, p, t) for k, (p, t) in msgs.items()) + "\r\n\r\nOK\r\n")
            elif cmd.startswith("AT+CMGD="):
                msgs.pop(int(cmd[8:]), None)
                send("\r\nOK\r\n")
            else:
                send("\r\nOK\r\n")


def lorrotec(frames, secs=0.05):
    data = open(frames, "rb").read()
    while True:
        for i in range(0, len(data), 22):
            send(data[i:i + 22])
            time.sleep(float(secs))


def pic(v):
    bits = struct.unpack(">I", struct.pack(">f", v))[0]
    if v == 0:
        return bytes(4)
    return bytes([(bits >> 23) & 0xFF, ((bits >> 24) & 0x80) | ((bits >> 16) & 0x7F), (bits >> 8) & 0xFF, bits & 0xFF])


def xor(bs):
    r = 0
    for b in bs:
        r ^= b
    return r


def sm1w(rec):
    relays, buf = [0, 0], b""
    values = {1: b"SN0042", 2: b"1.07", 42: b"SM1W", 3: pic(23.5) + pic(0), 4: bytes([0b0100101]),
              37: pic(21.0) + pic(50.0) + b"\x01", 16: bytes([0, 30, 10, 15, 3, 24, 20, 0]), 17: bytes([0, 1, 0]),
              0x40: bytes([0, 0, 10, 15, 3, 24]), 20: bytes([6, 0, 0, 0]), 41: pic(60.0),
              33: pic(21.0) + pic(50.0) + pic(1013.0) + pic(3.5) + pic(20.0) + pic(0.5) + b"\x5a"}
    while True:
        buf += os.read(master, 1024)
        while len(buf) >= 2 and buf[0] == 0x1D and len(buf) >= 5 + buf[1]:
            frame, buf = buf[:5 + buf[1]], buf[5 + buf[1]:]
            if mute:
                continue
            addr, inner = frame[2], frame[3:3 + frame[1]]
            n, group, code, data = inner[0], inner[1], inner[2], inner[3:3 + inner[0]]
            reply = b""
            if group == 2:
                record(rec, {"address": addr, "code": code, "data": list(data)})
                if code in (23, 24):
                    relays[data[2]] = data[0]
            elif code in (23, 24):
                reply = bytes(relays)
            elif code == 21:
                s = data[0] + 256 * data[1]
                reply = bytes((s + i) & 0xFF for i in range(data[2]))
            else:
                reply = values.get(code, b"")
            ri = bytes([len(reply), 0x00, 0xC8]) + reply
            ri += bytes([xor(ri)])
            out = bytes([len(ri), addr]) + ri
            send(b"\x1d" + out + bytes([xor(out), 0x03]))
        if buf and buf[0] != 0x1D:
            buf = buf[1:]


print("ready", os.ttyname(slave), flush=True)
try:
    {"d9111": d9111, "lorrotec": lorrotec, "sm1w": sm1w}[mode](*[a for a in args if a != "mute"])
finally:
    if os.path.islink(port):
        os.remove(port)
