# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the live measurement. MEAS_START_CIB / MEAS_START_CIB_EXT0 start a stream of one line per sample
# (SAMPLE_RATE samples a second) until MEAS_STOP_CIB or any other command but ZERO_NA:
#   result1, result2, result3, stop flag, zero flag, battery [, GPS connected, GPS flag, lat, lon, alt]
# The results are squared field strengths (V/m)^2, as the program's correction (k^2/kAvg^2)
# implies. The field swings slowly around live.field_v_per_m. Above the probe's e_max the value is
# held at e_max and the stop flag says OVERDRIVE; ZERO_NA zeroes for live.zero_s seconds, with
# results 0 and the zero flag live.zero_flag.
import math
import random
import time

from devstate import OK, num


def level(base, variation, period, t, seed=0):
    """Field strength in V/m at t seconds: a slow swing, a faster ripple and a little noise."""
    rnd = random.Random(seed * 1000003 + int(t * 10))
    swing = 1 + variation * math.sin(2 * math.pi * t / period) + 0.1 * variation * math.sin(2 * math.pi * t / 3.7)
    return max(0.0, base * swing * (1 + 0.03 * (rnd.random() - 0.5)))


def sample_line(dev):
    live, p, now = dev.state["live"], dev.state["probe"], time.time()
    e = 0.0
    if p["connected"]:
        e = level(live["field_v_per_m"], live["variation"], live["period_s"], now - dev.started)
    stop = zero = "0"
    if now < dev.zero_until:
        e, zero = 0.0, live["zero_flag"]
    elif e > p["e_max"]:
        e, stop = p["e_max"], "OVERDRIVE"
    if p["connection"] == "CONN_NBASE32":       # E and H channel
        results = [e * e, (e / 376.7) ** 2, 0.0]
    elif p["connection"] == "CONN_VIRTUAL":     # three axes
        results = [e * e * 0.30, e * e * 0.45, e * e * 0.25]
    else:
        results = [e * e, 0.0, 0.0]
    fields = [num(x) for x in results] + [stop, zero, str(int(dev.state["device"]["battery"]))]
    if dev.streaming == "EXT0":
        gps = live["gps"]
        flag = "_GPSNOTCONNECTED" if not gps["connected"] else "_GPSVALID" if gps["valid"] else "_GPSINVALID"
        fields += ["GPS_TRUE" if gps["connected"] else "NO_GPS", flag,
                   "%.6f" % gps["lat"], "%.6f" % gps["lon"], "%.1f" % gps["alt"]]
    return ", ".join(fields)


def sample_period(dev):
    return 1.0 / max(1, int(dev.state["settings"].get("SAMPLE_RATE", "5")))


def start_cib(dev, arg):
    dev.streaming, dev.next_sample = "CIB", time.time()
    return None   # the stream lines are the replies


def start_cib_ext0(dev, arg):
    dev.streaming, dev.next_sample = "EXT0", time.time()
    return None


def stop(dev, arg):
    dev.streaming = None
    return OK


def zero(dev, arg):
    dev.zero_until = time.time() + dev.state["live"]["zero_s"]
    return None   # sent without a reply


COMMANDS = {"MEAS_START_CIB": start_cib, "MEAS_START_CIB_EXT0": start_cib_ext0,
            "MEAS_STOP_CIB": stop, "ZERO_NA": zero}
