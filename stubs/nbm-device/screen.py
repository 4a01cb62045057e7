# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# SCREENSHOT? answers the display as a 1-bit BMP in hex: 240x320 (10302 bytes) on the 550,
# 128x64 (1086 bytes) on the 520, the two sizes the program accepts. The picture is drawn from the
# state: the field strength now in seven-segment digits, a level bar against the probe's range,
# the battery, the clock, the remote state and (550) the field of the last minutes.
import math
import struct
import time

import live

SEGMENTS = {"0": "abcdef", "1": "bc", "2": "abged", "3": "abgcd", "4": "fgbc", "5": "afgcd",
            "6": "afgedc", "7": "abc", "8": "abcdefg", "9": "abcdfg", "-": "g"}


class Canvas:
    def __init__(self, width, height):
        self.width, self.height = width, height
        self.black = [[False] * width for _ in range(height)]

    def fill(self, x, y, w, h):
        for row in range(max(0, int(y)), min(self.height, int(y + h))):
            for col in range(max(0, int(x)), min(self.width, int(x + w))):
                self.black[row][col] = True

    def frame(self, x, y, w, h):
        self.fill(x, y, w, 1)
        self.fill(x, y + h - 1, w, 1)
        self.fill(x, y, 1, h)
        self.fill(x + w - 1, y, 1, h)

    def text(self, x, y, text, w, h):
        """Seven-segment digits, '-', '.' and ':'; returns the x after the text."""
        t = max(2, h // 9)
        for ch in text:
            if ch in ".:":
                self.fill(x, y + h - t, t, t)
                if ch == ":":
                    self.fill(x, y + h // 3, t, t)
                x += 2 * t
                continue
            rects = {"a": (t, 0, w - 2 * t, t), "b": (w - t, t, t, h / 2 - t), "c": (w - t, h / 2, t, h / 2 - t),
                     "d": (t, h - t, w - 2 * t, t), "e": (0, h / 2, t, h / 2 - t), "f": (0, t, t, h / 2 - t),
                     "g": (t, h / 2 - t / 2, w - 2 * t, t)}
            for seg in SEGMENTS.get(ch, ""):
                rx, ry, rw, rh = rects[seg]
                self.fill(x + rx, y + ry, rw, rh)
            x += w + 2 * t
        return x

    def bmp(self):
        row_bytes = (self.width + 31) // 32 * 4
        pixels = bytearray()
        for row in reversed(self.black):          # bottom-up
            line = bytearray(row_bytes)
            for col, black in enumerate(row):
                if not black:                     # palette index 1 = white
                    line[col // 8] |= 0x80 >> (col % 8)
            pixels += line
        head = b"BM" + struct.pack("<IHHI", 62 + len(pixels), 0, 0, 62)
        info = struct.pack("<IiiHHIIiiII", 40, self.width, self.height, 1, 1, 0, len(pixels), 2835, 2835, 2, 0)
        return head + info + b"\x00\x00\x00\x00\xff\xff\xff\x00" + bytes(pixels)


def field_at(dev, t):
    live_state, p = dev.state["live"], dev.state["probe"]
    if not p["connected"]:
        return None
    return live.level(live_state["field_v_per_m"], live_state["variation"], live_state["period_s"], t)


def level_bar(c, dev, value, x, y, w, h):
    p = dev.state["probe"]
    c.frame(x, y, w, h)
    if value:
        share = math.log10(max(value, p["e_min"]) / p["e_min"]) / math.log10(p["e_max"] / p["e_min"])
        c.fill(x + 2, y + 2, (w - 4) * min(1.0, share), h - 4)


def battery(c, dev, x, y, w, h):
    c.frame(x, y, w, h)
    c.fill(x + w, y + h // 4, 3, h // 2)
    c.fill(x + 2, y + 2, (w - 4) * dev.state["device"]["battery"] / 100.0, h - 4)


def draw(dev):
    now = time.time()
    value = field_at(dev, now - dev.started)
    if value is not None and now < dev.zero_until:
        value = 0.0
    shown = "----" if value is None else "%.2f" % min(value, 999.99)
    remote = dev.state["device"]["remote"] not in ("OFF", "REMOTE_OFF")
    clock = dev.now().strftime("%H:%M")
    if dev.state["device_type"] == "520":
        c = Canvas(128, 64)
        c.text(4, 4, shown, 16, 30)
        battery(c, dev, 100, 2, 22, 10)
        c.text(84, 18, clock, 6, 10)
        level_bar(c, dev, value, 2, 48, 124, 12)
        return c
    c = Canvas(240, 320)
    c.frame(0, 0, 240, 320)
    (c.fill if remote else c.frame)(8, 8, 14, 14)
    c.text(70, 6, clock, 14, 22)
    battery(c, dev, 186, 8, 40, 18)
    c.text(16, 80, shown, 40, 70)
    level_bar(c, dev, value, 10, 180, 220, 20)
    c.frame(10, 220, 220, 90)
    if value is not None:                        # the field of the last 218 seconds
        top = max(field_at(dev, now - dev.started - k) for k in range(218)) or 1.0
        for k in range(218):
            v = field_at(dev, now - dev.started - 217 + k)
            c.fill(11 + k, 308 - 84 * v / top, 1, 84 * v / top + 1)
    return c


def screenshot(dev, arg):
    return draw(dev).bmp().hex().upper()


COMMANDS = {"SCREENSHOT?": screenshot}
