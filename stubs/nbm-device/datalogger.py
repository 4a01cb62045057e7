# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the datalogger memory (DL_FREE_MEM?, DL_NUMBER?, DL_INFO? n, DL_DATA? n, DL_VOICE? n; n from 1).
# Each dataset in the state names its type (XYZ, HST, TIM, SPA), storing time, field level and
# size; DL_DATA? computes it from that and from the device and probe state, in the archive's binary
# layout (the dataset header, then the sub datasets; BinaryWriter, strings UTF-16 with a 7-bit
# length) as "TYPE,hexdata". Values are field strengths in V/m (unit V_m).
# DL_VOICE? answers "samples,hexdata", signed 8-bit samples at 8 kHz (a tone).
import datetime
import math
import struct

from devstate import day, ddmmyy
import info
import live

FINE_TYPES = {"XYZ": "XYZ", "HST": "HST", "TIM": "T1", "SPA": "S1"}
EPOCH = datetime.datetime(1, 1, 1)


class Writer:
    """The bytes .NET's BinaryWriter(stream, Encoding.Unicode) writes."""

    def __init__(self):
        self.data = bytearray()

    def i32(self, v):
        self.data += struct.pack("<i", int(v))

    def i64(self, v):
        self.data += struct.pack("<q", int(v))

    def f32(self, v):
        self.data += struct.pack("<f", v)

    def f64(self, v):
        self.data += struct.pack("<d", v)

    def s(self, text):
        raw = str(text).encode("utf-16-le")
        n = len(raw)
        while n >= 0x80:
            self.data.append((n & 0x7F) | 0x80)
            n >>= 7
        self.data.append(n)
        self.data += raw

    def when(self, moment):
        """DateTime.ToBinary() of a local time without kind: its ticks."""
        d = moment - EPOCH
        self.i64((d.days * 86400 + d.seconds) * 10 ** 7 + d.microseconds * 10)

    def gps(self, gps, k=0):
        self.s("NORMAL" if gps else "OFF")
        self.f64(gps["lat"] + k * 0.00004 if gps else 0.0)
        self.f64(gps["lon"] + k * 0.00006 if gps else 0.0)
        self.f32(gps["alt"] if gps else 0.0)


def rms(values):
    return math.sqrt(sum(v * v for v in values) / len(values))


def _header(w, dev, ds, stored):
    d, p = dev.state["device"], dev.state["probe"]
    w.i32(3)
    w.s(FINE_TYPES[ds["type"]])
    w.s(d["product_name"])
    w.s(d["serial_number"])
    w.when(datetime.datetime.combine(day(d["cal_due"]), datetime.time()))
    w.when(stored)
    w.gps(ds.get("gps"))
    w.s(p["product_name"])
    w.s(p["serial_number"])
    w.when(datetime.datetime.combine(info.probe_due(p), datetime.time()))
    w.s(p["field_type"])
    w.s(p["connection"])
    for x in (p["freq_min"], p["freq_max"], 0.0, 0.0, p["e_min"], p["e_max"], 0.0, 0.0):
        w.f32(x)
    w.s("YES" if p["shaped"] else "NO")
    w.i32(p["standard_id"])
    w.s(p["standard_name"])
    w.s("OFF")           # apply standard
    w.f64(900e6)         # frequency
    w.s("OFF")           # frequency correction
    w.f32(1.0)           # Eref E
    w.f32(1.0)           # Eref H
    w.s("FIXED_COMBI")
    w.s("V_m")           # unit of the values
    w.s("V_m")           # first display unit
    w.s("LIVEMEASDATA_RESULTS_FORMAT_LINEAR")
    w.s("OFF")           # auto zero interval


def dataset_bytes(dev, ds):
    w, stored, kind = Writer(), datetime.datetime.fromisoformat(ds["stored"]), ds["type"]
    seed = sum(map(ord, ds["stored"]))

    def field(t):
        return live.level(ds["field"], 0.3, 40.0, t, seed)

    _header(w, dev, ds, stored)
    gps = ds.get("gps")
    if kind == "XYZ":
        act, x, y, z = field(0.0), *ds["xyz"]
        norm = math.sqrt(x * x + y * y + z * z)
        w.s("ACT")
        w.i32(ds["avg_time"])
        w.i32(ds["avg_time"])
        w.f32(rms([field(-t) for t in range(ds["avg_time"])]))
        w.f32(act)
        for c in (x, y, z):
            w.f32(act * c / norm)
    elif kind == "HST":
        rate, interval = ds["sample_rate"], ds["history_min"] * 60 / 200.0
        per_sub = max(1, round(interval * rate))
        subs = [[field(k * interval + j / rate) for j in range(per_sub)] for k in range(ds["count"])]
        for k in ds.get("zero_subs", []):
            subs[k] = [0.0] * per_sub
        w.i32(rate)
        w.s("ACT")
        w.i32(360)
        w.i32(min(360, int(interval * ds["count"])))
        w.i32(ds["history_min"])
        w.i32(per_sub)
        w.f32(rms([v for sub in subs for v in sub]))
        w.f32(subs[-1][-1])
        w.f32(subs[-1][-1])
        w.f32(0.0)
        for k, sub in enumerate(subs):
            w.gps(gps)
            for v in (min(sub), rms(sub), max(sub)):
                w.f32(v)
            w.s("Dataset_field_strength_zero" if k in ds.get("zero_subs", []) else "NO")
    elif kind == "TIM":
        interval = ds["interval_s"]
        w.i32(interval)
        w.i64(ds["count"] * interval * 10 ** 7)
        for k in range(ds["count"]):
            sub = [field(k * interval + j) for j in range(interval)]
            w.gps(gps)
            for v in (min(sub), rms(sub), max(sub)):
                w.f32(v)
            w.s("NO")
    elif kind == "SPA":
        rate = 5
        w.i32(rate)
        w.s(ds["mode"])
        for k in range(ds["count"]):
            w.gps(gps, k)
            w.f32(field(k * ds["interval_s"]) * (1 + 0.4 * math.sin(k)))
            w.i32(k * ds["interval_s"] * rate)  # storing time in samples
    return bytes(w.data)


def voice_samples(voice):
    n = int(voice["seconds"] * 8000)
    fade = min(400, n // 2) or 1
    return bytes(int(round(90 * math.sin(2 * math.pi * voice["tone_hz"] * i / 8000.0)
                           * min(1.0, i / fade, (n - i) / fade))) & 0xFF for i in range(n))


def _dataset(dev, arg):
    index = int(arg)
    if index < 1:
        raise IndexError(index)
    return dev.state["datalogger"]["datasets"][index - 1]


def free_mem(dev, arg):
    dl = dev.state["datalogger"]
    used = sum(len(dataset_bytes(dev, ds)) + (len(voice_samples(ds["voice"])) if ds.get("voice") else 0)
               for ds in dl["datasets"])
    return "%.1f" % max(0.0, 100.0 * (1 - used / float(dl["capacity_bytes"])))


def number(dev, arg):
    return str(len(dev.state["datalogger"]["datasets"]))


def dl_info(dev, arg):
    ds = _dataset(dev, arg)
    stored = datetime.datetime.fromisoformat(ds["stored"])
    return "%d,%s,%s,%s,%s" % (
        1 if ds["type"] == "XYZ" else ds["count"], ddmmyy(stored), stored.strftime("%H:%M:%S"),
        "_STD_MEASUREMENT_550" if dev.state["device_type"] == "550" else "_STD_MEASUREMENT",
        "_ID_YES" if ds.get("voice") else "_ID_NO")


def dl_data(dev, arg):
    ds = _dataset(dev, arg)
    return ds["type"] + "," + dataset_bytes(dev, ds).hex().upper()


def dl_voice(dev, arg):
    ds = _dataset(dev, arg)
    samples = voice_samples(ds["voice"]) if ds.get("voice") else b""
    return "%d,%s" % (len(samples), samples.hex().upper())


COMMANDS = {"DL_FREE_MEM?": free_mem, "DL_NUMBER?": number, "DL_INFO?": dl_info,
            "DL_DATA?": dl_data, "DL_VOICE?": dl_voice}
