# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the state the stand-in keeps (a JSON file), its defaults for the types 550 and 520, and the
# reply codes. Edit the state file while the stand-in runs; it reloads it when the file changes.
import datetime
import json
import os

OK = "0"
ERR_UNKNOWN = "401"      # command not known
ERR_PARAM = "402"        # parameter missing or out of range
ERR_OPTION_CODE = "415"  # option activation code refused (every code is refused)


def num(x):
    """A number as the device writes it (invariant culture)."""
    return "%.7g" % x


def day(text):
    """'2025-03-01' -> date"""
    return datetime.date.fromisoformat(text)


def ddmmyy(d):
    return d.strftime("%d.%m.%y")


def add_months(d, months):
    m = d.month - 1 + months
    return d.replace(year=d.year + m // 12, month=m % 12 + 1, day=min(d.day, 28))


def _standards():
    # ICNIRP 1998 reference levels, device form: start frequency, then segments of
    # (upper frequency in Hz, value, steepness); the limit is value * f^steepness, in V/m (H as E = 377 * H).
    public = {"name": "ICNIRP 1998 public", "e_start": 100e3,
              "e": [[1e6, 87, 0], [10e6, 87e3, -0.5], [400e6, 28, 0], [2e9, 1.375e-3, 0.5], [300e9, 61, 0]],
              "h_start": 100e3,
              "h": [[150e3, 1885, 0], [10e6, 2.7521e8, -1], [400e6, 27.521, 0], [2e9, 1.3949e-3, 0.5], [300e9, 60.32, 0]]}
    occupational = {"name": "ICNIRP 1998 occupational", "e_start": 100e3,
                    "e": [[1e6, 610, 0], [10e6, 610e6, -1], [400e6, 61, 0], [2e9, 3e-3, 0.5], [300e9, 137, 0]],
                    "h_start": 100e3,
                    "h": [[10e6, 6.032e8, -1], [400e6, 60.32, 0], [2e9, 3.016e-3, 0.5], [300e9, 135.72, 0]]}
    user = {"name": "USER 10 V per m", "e_start": 100e3, "e": [[300e9, 10, 0]],
            "h_start": 100e3, "h": [[300e9, 10, 0]]}
    return {"user": user, "safety": [public, occupational]}


def _datasets():
    gps = {"lat": 48.5216, "lon": 9.0576, "alt": 341.0}
    return [
        {"type": "XYZ", "stored": "2025-03-12T09:41:07", "field": 4.2, "xyz": [0.55, 0.62, 0.56],
         "avg_time": 360, "gps": gps, "voice": None},
        {"type": "HST", "stored": "2025-03-12T10:02:30", "field": 2.8, "count": 120, "history_min": 6,
         "sample_rate": 5, "zero_subs": [40, 41], "gps": None, "voice": {"seconds": 2.0, "tone_hz": 523}},
        {"type": "TIM", "stored": "2025-03-13T14:00:00", "field": 1.6, "count": 30, "interval_s": 60,
         "gps": None, "voice": None},
        {"type": "SPA", "stored": "2025-03-13T15:20:10", "field": 5.5, "count": 12, "interval_s": 10,
         "mode": "DISCRETE", "gps": gps, "voice": {"seconds": 1.2, "tone_hz": 880}},
    ]


def default_state(dev_type):
    """The state of a new device. Keys worth knowing:
    device.firmware      the program reads 550 setups by blocks from V2.1.8 on and measures with GPS
                         (MEAS_START_CIB_EXT0) from V2.2.4 on
    device.form          BIG (550) or SMALL (520), as DEVICE_INFO? reports it
    device.product_name  holds the type as the program's setup files name it (DeviceType "NBM-520"):
                         the program sends an opened 520 setup file only to a device whose name holds it
    device.power         "external" makes POWER_MODE? answer POWERINFO_EXT (the firmware update
                         wants it), anything else BATTERY
    device.clock_offset_s  the device clock against the PC clock
    device.in_updater    true: the device runs its firmware updater
    probe.connected / probe.connection (CONN_NBASE30 one channel, CONN_NBASE32 E and H channel,
                         CONN_VIRTUAL three axes) / probe.cal (frequency, correction factor)
    settings             working settings by block name (setups.TABLE); setups: the nine slots
    datalogger.datasets  type XYZ, HST, TIM or SPA; field (V/m), count, gps, voice (seconds, tone_hz)
    live                 field_v_per_m (above probe.e_max: over range), zero_s, zero_flag, gps
    """
    import setups  # the settings table lives with the setup commands
    big = dev_type == "550"
    settings = setups.default_settings(dev_type)
    slots = [None] * 9
    if big:
        slots[0] = dict(settings, sSetupLabel="Default")
        slots[1] = dict(settings, iAvrTimeX="60", eResType="AVG", sSetupLabel="Outdoor 1 min")
        slots[2] = dict(settings, eFreqCorr="ON", f64Freq="2450000000", sSetupLabel="WLAN 2.4 GHz")
    return {
        "device_type": dev_type,
        "device": {
            "product_name": "Jalvanor NBM-" + dev_type, "production_id": "2401/0017",
            "serial_number": ("B-" if big else "S-") + "00142", "device_id": dev_type + "-1",
            "form": "BIG" if big else "SMALL",
            "firmware": "V2.3.0" if big else "V1.4.2", "updater_version": "V1.05",
            "part_number": "J%s-FW-0230" % dev_type,
            "cal_date": "2025-11-10", "cal_due": "2027-11-10",
            "options": [{"name": "Datalogger", "on": big}, {"name": "GPS receiver", "on": big},
                        {"name": "Voice recorder", "on": big}, {"name": "Spatial averaging", "on": False}],
            "battery": 78, "power": "battery", "clock_offset_s": 0,
            "remote": "OFF", "gui_freeze": "OFF", "ehp_mode": "OFF", "in_updater": False,
        },
        "probe": {
            "connected": True, "product_name": "JP-30 E-field probe", "production_id": "2312/0042",
            "ordering_number": "JP30-100", "serial_number": "P-0815",
            "cal_date": "2025-10-01", "cal_interval_months": 24, "field_type": "E",
            "connection": "CONN_NBASE30", "shaped": False, "ref_field": 10.0,
            "standard_id": 0, "standard_name": "---",
            "freq_min": 100e3, "freq_max": 3e9, "e_min": 0.2, "e_max": 320.0, "k0": 1.0, "k_avg": 1.02,
            "cal": [[1e5, 1.05], [1e6, 1.02], [1e7, 1.0], [1e8, 0.98], [1e9, 1.01], [3e9, 1.06]],
        },
        "settings": settings,
        "setups": slots,
        "standards": _standards(),
        "datalogger": {"capacity_bytes": 2097152, "datasets": _datasets() if big else []},
        "live": {"field_v_per_m": 3.5, "variation": 0.3, "period_s": 20, "zero_s": 3,
                 "zero_flag": "MEAS_FLOW_ZERO_VAL",
                 "gps": {"connected": big, "valid": True, "lat": 48.5216, "lon": 9.0576, "alt": 341.0}},
    }


def load(path, dev_type):
    """Reads the state file; writes the defaults for dev_type first if there is none."""
    if not os.path.exists(path):
        save(path, default_state(dev_type or "550"))
    with open(path, encoding="utf-8") as f:
        state = json.load(f)
    if dev_type and state.get("device_type") != dev_type:
        raise SystemExit("state file %s holds a %s, not a %s" % (path, state.get("device_type"), dev_type))
    import setups
    state["settings"] = dict(setups.default_settings(state["device_type"]), **state["settings"])
    return state


def save(path, state):
    folder = os.path.dirname(os.path.abspath(path))
    os.makedirs(folder, exist_ok=True)
    tmp = path + ".tmp"
    with open(tmp, "w", encoding="utf-8") as f:
        json.dump(state, f, indent=1)
    os.replace(tmp, path)
