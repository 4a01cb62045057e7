#!/usr/bin/env python3
# Stand-in for the meter (a device), written from the protocol the program's code speaks
# (Jalvanor.DeviceCommunication): it plays the handheld field-strength meter on a pseudo-terminal.
# The program writes "COMMAND[ argument];" (text in code page 1252); the stand-in answers
# "reply;" from the state it keeps in a JSON file (see devstate.py), which it reloads when the
# file changes and writes back when a command changes it. The other end of the pty is linked to a
# port path (e.g. /dev/ttyUSB0); the program opens it with Mono's SerialPort, which needs the
# LD_PRELOAD shim ptyshim.c on a pty (start-device.sh builds it).
import argparse
import datetime
import errno
import os
import select
import signal
import sys
import time
import tty

import datalogger
import devstate
import firmware
import info
import live
import screen
import setups
import standards


class Device:
    def __init__(self, fd, state_path, dev_type):
        self.fd, self.state_path = fd, state_path
        self.state = devstate.load(state_path, dev_type)
        self.mtime = os.stat(state_path).st_mtime_ns
        self.started = time.time()
        self.streaming = None      # None, "CIB" or "EXT0"
        self.next_sample = 0.0
        self.zero_until = 0.0
        self.updater = 1 if self.state["device"].get("in_updater") else None
        self.handlers = {}
        for module in (info, setups, standards, datalogger, live, screen, firmware):
            self.handlers.update(module.COMMANDS)

    # -- state -------------------------------------------------------------------------------
    def save(self):
        devstate.save(self.state_path, self.state)
        self.mtime = os.stat(self.state_path).st_mtime_ns

    def reload_if_edited(self):
        try:
            mtime = os.stat(self.state_path).st_mtime_ns
            if mtime != self.mtime:
                self.mtime = mtime
                self.state = devstate.load(self.state_path, None)
                self.updater = 1 if self.state["device"].get("in_updater") else self.updater
                log("state reloaded")
        except (OSError, ValueError) as e:
            log("state file not read: %s" % e)

    def now(self):
        return datetime.datetime.now() + datetime.timedelta(seconds=self.state["device"]["clock_offset_s"])

    # -- line --------------------------------------------------------------------------------
    def write_raw(self, data):
        deadline = time.time() + 3          # given up when the program reads nothing for 3 s
        while data and time.time() < deadline:
            if not select.select([], [self.fd], [], 0.1)[1]:
                continue
            try:
                data = data[os.write(self.fd, data):]
                deadline = time.time() + 3
            except BlockingIOError:
                pass

    def write(self, text):
        self.write_raw(text.encode("cp1252", "replace"))

    def read_raw(self, timeout):
        """What arrived within timeout; None when the program has the port closed."""
        if not select.select([self.fd], [], [], timeout)[0]:
            return b""
        try:
            return os.read(self.fd, 4096)
        except BlockingIOError:    # the program reopened the port between select and read
            return b""
        except OSError as e:
            if e.errno != errno.EIO:
                raise
            self.streaming = None  # nobody has the port open
            time.sleep(0.05)
            return None

    # -- commands ----------------------------------------------------------------------------
    def handle(self, line):
        name, _, arg = line.strip().partition(" ")
        if not name:
            return
        log("<- " + line.strip()[:120])
        if self.updater is not None:
            firmware.updater_command(self, name, arg)
            return
        if name != "ZERO_NA":
            self.streaming = None  # a command ends the measurement stream
        handler = self.handlers.get(name) or setups.generic(name)
        try:
            reply = handler(self, arg) if handler else devstate.ERR_UNKNOWN
        except (ValueError, IndexError, KeyError, TypeError) as e:
            log("bad parameter: %r" % e)
            reply = devstate.ERR_PARAM
        if reply is not None:
            log("-> " + reply[:120])
            self.write(reply + ";")

    def run(self):
        buf = b""
        while True:
            timeout = 0.5
            if self.streaming:
                timeout = max(0.0, self.next_sample - time.time())
            data = self.read_raw(timeout)
            buf = buf + data if data is not None else b""
            while True:
                cmd, buf = split_command(buf)
                if cmd is None:
                    break
                self.handle(cmd.decode("cp1252"))
            if self.streaming and time.time() >= self.next_sample:
                self.write(live.sample_line(self) + ";")
                self.next_sample += live.sample_period(self)
                if self.next_sample < time.time() - 1:
                    self.next_sample = time.time()
            if not data:
                self.reload_if_edited()


def split_command(buf):
    """The first command up to ';' outside double quotes, and the rest."""
    quoted = False
    for i, b in enumerate(buf):
        if b == 0x22:
            quoted = not quoted
        elif b == 0x3B and not quoted:
            return buf[:i], buf[i + 1:]
    return None, buf


def log(text):
    if VERBOSE:
        print(time.strftime("%H:%M:%S ") + text, flush=True)


VERBOSE = False


def main():
    global VERBOSE
    ap = argparse.ArgumentParser(description="Stand-in for the field-strength meter on a pseudo-terminal.")
    ap.add_argument("--link", default="/dev/ttyUSB0", help="path linked to the program's end of the pty")
    ap.add_argument("--type", choices=("550", "520"), help="device type (for a new state file)")
    ap.add_argument("--state", help="JSON state file (made with defaults if missing)")
    ap.add_argument("--verbose", action="store_true", help="log commands and replies")
    args = ap.parse_args()
    VERBOSE = args.verbose
    state_path = args.state or os.path.expanduser("~/.nbm-device/state-%s.json" % (args.type or "550"))

    master, slave = os.openpty()
    tty.setraw(slave)
    name = os.ttyname(slave)
    os.close(slave)               # the program opens it; until then reads give EIO
    os.set_blocking(master, False)
    device = Device(master, state_path, args.type)
    if os.path.lexists(args.link):
        os.unlink(args.link)
    os.symlink(name, args.link)
    print("device %s on %s (%s), state %s" % (device.state["device_type"], args.link, name, state_path),
          flush=True)
    signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
    try:
        device.run()
    except KeyboardInterrupt:
        pass
    finally:
        if os.path.islink(args.link) and os.readlink(args.link) == name:
            os.unlink(args.link)


if __name__ == "__main__":
    sys.exit(main())
