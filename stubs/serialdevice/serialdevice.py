#!/usr/bin/env python3
"""Stand-in for the measuring device on a serial port (RS232), for PellaRix's serial read-out
(SLMRead, transfer "serial port (RS232)") and its live plant monitoring (frmAnlagenueber).
The device is not rebuilt: this speaks its protocol on a pseudo-terminal.

Start (as root, so that the link in /dev can be made):
    python3 stubs/serialdevice/serialdevice.py [--link /dev/ttyUSB7] [--live] [--period 1]
                                               [--data FILE] [--log FILE] [--ready FILE]
  It opens a pseudo-terminal, links it as /dev/ttyUSB7 (Mono's SerialPort.GetPortNames() lists
  /dev/ttyS*, /dev/ttyUSB* and /dev/ttyACM*, and so the program's port lists show the link),
  prints "<link> -> /dev/pts/N" and, with --ready, writes that line to FILE once it listens.
Stop: kill -TERM <pid> (or Ctrl-C); it removes its link.
The program that opens the port runs with LD_PRELOAD=<repo>/stubs/serialdevice/libptymodem.so
(make -C stubs/serialdevice): Mono's SerialPort.Open sets DTR/RTS, which a pseudo-terminal
refuses with "Inappropriate ioctl for device"; ptymodem.c answers those requests.

Protocol (the same as the USB stand-in stubs/SLABHIDtoUART, line by line, paced at the speed
the program set on the port; lines "#<type><fields>\\r\\n"):
    'O'            download: #S, #I, #P, #T (start), #D per record, #E (see
                   stubs/SLABHIDtoUART/SLABHIDtoUART.c for the fields) from the data file.
    'T'+12 digits  set the clock (ddMMyyHHmmss); answer "#R" + clock + "00".
    'R'            read the clock; the same answer.
    'W'+18 bytes   settings: logged; answer the #S and the #P record.
    'A','S','H'    start a measurement (mean / logger / maximum): logged.
    '?', CR, LF    wake-up / ignored.
  --live: every --period seconds a line "#M Ptot <W/m2> Tmes <C>" (Ptot is field 2, Tmes
  field 4 when split at single blanks, as frmAnlagenueber reads it), the values taken in turn
  from the data file; not while a download is being sent.
Data: --data, else $PELLARIX_DEVICE_DATA, else stubs/SLABHIDtoUART/device-data.txt.
Log (commands, settings, clock): stderr, and appended to --log / $PELLARIX_DEVICE_LOG if given.
"""
import argparse
import datetime
import os
import select
import signal
import sys
import termios
import time
import tty

HERE = os.path.dirname(os.path.abspath(__file__))
DEFAULT_DATA = os.path.join(HERE, "..", "SLABHIDtoUART", "device-data.txt")
SPEEDS = {getattr(termios, "B%d" % b): b for b in
          (1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200, 230400) if hasattr(termios, "B%d" % b)}


class Data:
    def __init__(self, path):
        self.device, self.version, self.year, self.serial = "0401", 34, 12, 1234
        self.interval, self.ring, self.wrap, self.eeprom = 1, 0, 10, 0x8000
        self.start = datetime.datetime.now() - datetime.timedelta(hours=1)
        self.clock0 = datetime.datetime.now()
        self.values = []
        invalues = False
        with open(path, encoding="utf-8") as f:
            for line in f:
                line = line.split("#", 1)[0].strip()
                if not line:
                    continue
                if invalues:
                    parts = line.split()
                    if len(parts) >= 2:
                        self.values.append((float(parts[0]), float(parts[1])))
                    continue
                if ":" not in line:
                    continue
                key, value = (x.strip() for x in line.split(":", 1))
                if key == "device":
                    self.device = (value + "    ")[:4]
                elif key in ("version", "year", "serial", "interval", "ring", "wrap"):
                    setattr(self, key, int(value))
                elif key == "eeprom":
                    self.eeprom = int(value, 16)
                elif key in ("start", "clock"):
                    setattr(self, "start" if key == "start" else "clock0",
                            datetime.datetime.strptime(value, "%d.%m.%y %H:%M:%S"))
                elif key == "values":
                    invalues = True


class Device:
    def __init__(self, data, logfile):
        self.d = data
        self.logfile = logfile
        self.offset = data.clock0 - datetime.datetime.now()
        self.settings = "W000000000101010100"
        self.cmd = b""

    def log(self, text):
        sys.stderr.write("[serial device stand-in] %s\n" % text)
        sys.stderr.flush()
        if self.logfile:
            with open(self.logfile, "a", encoding="utf-8") as f:
                f.write(text + "\n")

    def clock(self):
        return (datetime.datetime.now() + self.offset).strftime("%d%m%y%H%M%S")

    def rec_S(self):
        d = self.d
        return "#S%s%04X%04X" % (d.device, d.version * 100 + d.year, d.serial)

    def rec_P(self):
        d = self.d
        used = min(255, len(d.values) * 100 // max(1, d.eeprom // 4))
        return "#P%04X%s00000%02X000000%02d" % (d.eeprom & 0xFFFF, self.settings[10:19], used, d.ring)

    def download(self):
        d = self.d
        step = 10 if d.interval == 10 else d.interval * 60
        code = {60: "0", 6: "1", 1: "2", 10: "3"}.get(d.interval, "2")
        lines = [self.rec_S(), "#I%s%02X0%s" % ("1" if d.interval == 10 else "0", d.interval, code), self.rec_P()]
        n = len(d.values)
        wrap = min(d.wrap, n) if d.ring else 0
        for i in range(n + 1):
            if i == wrap:
                # the program goes back one interval per line before the T (T included) less two
                back = len(lines) - 1 if d.ring and wrap > 0 else 0
                lines.append("#T" + (d.start + datetime.timedelta(seconds=back * step)).strftime("%d%m%y%H%M%S"))
            if i == n:
                break
            ptot, tmes = d.values[i]
            t = int(round(tmes * 10))
            if t < 0:
                t += 4096
            lines.append("#D%03X%03X" % (int(round(ptot)) & 0xFFF, t & 0xFFF))
        lines.append("#E%04X" % n)
        self.log("download: %d records (ring mode %d)" % (n, d.ring))
        return lines

    def byte(self, b):
        """Feeds one received byte; returns the lines to answer (or None)."""
        c = chr(b)
        if self.cmd:
            self.cmd += bytes([b])
            if self.cmd[:1] == b"T":
                if not c.isdigit():
                    self.log("clock command broken off")
                    self.cmd = b""
                    return self.byte(b)
                if len(self.cmd) == 13:
                    s = self.cmd[1:].decode()
                    try:
                        t = datetime.datetime.strptime(s, "%d%m%y%H%M%S")
                        self.offset = t - datetime.datetime.now()
                    except ValueError:
                        pass
                    self.log("clock set: %s.%s.%s %s:%s:%s (T%s)" % (s[0:2], s[2:4], s[4:6], s[6:8], s[8:10], s[10:12], s))
                    self.cmd = b""
                    return ["#R%s00" % self.clock()]
            elif self.cmd[:1] == b"W" and len(self.cmd) == 19:
                self.settings = self.cmd.decode("latin-1")
                s = self.settings
                cells = {"0": "mono", "1": "poly", "2": "amorph"}
                ivals = {"0": "1 h", "1": "6 min", "2": "1 min", "3": "10 s"}
                self.log("settings: %s (sleep=%s cell=%s celltype=%s unit=%s interval=%s autooff=%s)" % (
                    s, s[10], s[11], cells.get(s[12], "?"), "F" if s[14] == "1" else "C",
                    ivals.get(s[16], "?"), "on" if s[18] == "1" else "off"))
                self.cmd = b""
                return [self.rec_S(), self.rec_P()]
            return None
        if c == "?":
            self.log("wake-up '?'")
        elif c == "O":
            self.log("download 'O'")
            return self.download()
        elif c in "TW":
            self.cmd = bytes([b])
        elif c == "R":
            self.log("clock read")
            return ["#R%s00" % self.clock()]
        elif c in "ASH":
            self.log("measurement started: mode %s (%s)" % (c, {"A": "mean", "S": "logger", "H": "maximum"}[c]))
        elif c not in "\r\n":
            self.log("unknown byte 0x%02X" % b)
        return None


def main():
    ap = argparse.ArgumentParser(description="serial measuring-device stand-in")
    ap.add_argument("--link", default="/dev/ttyUSB7", help="name the program sees (symlink to the pty)")
    ap.add_argument("--live", action="store_true", help="send Ptot/Tmes lines for the monitoring window")
    ap.add_argument("--period", type=float, default=1.0, help="seconds between live lines")
    ap.add_argument("--data", default=os.environ.get("PELLARIX_DEVICE_DATA") or DEFAULT_DATA)
    ap.add_argument("--log", default=os.environ.get("PELLARIX_DEVICE_LOG"))
    ap.add_argument("--ready", help="file written once the device listens")
    ap.add_argument("--no-pace", action="store_true", help="send at full speed, not at the port's baud rate")
    args = ap.parse_args()

    dev = Device(Data(args.data), args.log)
    master, slave = os.openpty()
    tty.setraw(slave)
    pts = os.ttyname(slave)
    link = args.link
    if link:
        if os.path.islink(link):
            os.unlink(link)
        os.symlink(pts, link)

    def stop(*_):
        if link and os.path.islink(link) and os.readlink(link) == pts:
            os.unlink(link)
        sys.exit(0)

    signal.signal(signal.SIGTERM, stop)
    signal.signal(signal.SIGINT, stop)

    line = "%s -> %s" % (link or pts, pts)
    print(line, flush=True)
    dev.log("listening: %s, data %s%s" % (line, args.data, ", live" if args.live else ""))
    if args.ready:
        with open(args.ready, "w") as f:
            f.write(line + "\n")

    def send(lines):
        baud = SPEEDS.get(termios.tcgetattr(slave)[5], 115200)
        for text in lines:
            raw = (text + "\r\n").encode("latin-1")
            os.write(master, raw)
            if not args.no_pace:
                time.sleep(len(raw) * 10.0 / baud)

    live_i = 0
    next_live = time.monotonic() + args.period
    try:
        while True:
            timeout = max(0.0, next_live - time.monotonic()) if args.live else None
            r, _, _ = select.select([master], [], [], timeout)
            if r:
                try:
                    data = os.read(master, 4096)
                except OSError:
                    time.sleep(0.05)
                    continue
                for b in data:
                    answer = dev.byte(b)
                    if answer:
                        # what waits unread on the line is stale now
                        termios.tcflush(slave, termios.TCIFLUSH)
                        send(answer)
                        next_live = time.monotonic() + args.period
            if args.live and time.monotonic() >= next_live:
                values = dev.d.values or [(0.0, 0.0)]
                ptot, tmes = values[live_i % len(values)]
                live_i += 1
                # keep only the newest line waiting while nobody reads the port
                termios.tcflush(slave, termios.TCIFLUSH)
                send(["#M Ptot %d Tmes %.1f" % (round(ptot), tmes)])
                next_live = time.monotonic() + args.period
    finally:
        if link and os.path.islink(link) and os.readlink(link) == pts:
            os.unlink(link)


if __name__ == "__main__":
    main()
