# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the connect commands (empty command "@", BL?, REMOTE?/REMOTE, GUI_FREEZE), device and probe
# information with the probe's correction factors, battery and power mode, the clock, the options
# (DEV_OPTION?; every activation code is refused) and the version queries.
import datetime

from devstate import OK, ERR_PARAM, ERR_OPTION_CODE, num, day, ddmmyy, add_months
import setups

NO_CODE = "Y" * 16   # the code the program sends to deactivate an option


def q(text):
    return '"%s"' % text


def empty(dev, arg):
    return OK


def bootloader(dev, arg):
    d = dev.state["device"]
    return "NO,JALVANOR%s,%s" % (dev.state["device_type"], d["updater_version"])


def get_remote(dev, arg):
    return dev.state["device"]["remote"]


def set_remote(dev, arg):
    if not arg.strip():
        return ERR_PARAM
    dev.state["device"]["remote"] = arg.strip()
    dev.save()
    return OK


def gui_freeze(dev, arg):
    if not arg.strip():
        return ERR_PARAM
    dev.state["device"]["gui_freeze"] = arg.strip()
    return OK


def device_info(dev, arg):
    d = dev.state["device"]
    options = [q(o["name"]) for o in d["options"] if o["on"]]
    return ",".join([q(d["product_name"]), q(d["production_id"]), q(d["serial_number"]), q(d["device_id"]),
                     d["form"], d["firmware"], ddmmyy(day(d["cal_date"])), ddmmyy(day(d["cal_due"])),
                     str(len(options))] + options)


def probe_due(p):
    return add_months(day(p["cal_date"]), p["cal_interval_months"])


def probe_info(dev, arg):
    p = dev.state["probe"]
    if not p["connected"]:
        return '"---","---","---",01.01.00,01.01.00,E,0,0,0,0,Isotropic,"---"'
    limits_b = [p["freq_min"], p["freq_max"]] if p["connection"] == "CONN_NBASE32" else [0, 0]
    return ",".join([q(p["product_name"]), q(p["production_id"]), q(p["serial_number"]),
                     ddmmyy(day(p["cal_date"])), ddmmyy(probe_due(p)), p["field_type"],
                     num(p["freq_min"]), num(p["freq_max"])] + [num(x) for x in limits_b] +
                    ["Shaped" if p["shaped"] else "Isotropic", q(p["standard_name"])])


def _probe_part(p, field_type, cal):
    # field type, Fmin, Fmax, Emax, Emin, P1..P5, k0, kAvg, count, (frequency, factor)...
    parts = [field_type, num(p["freq_min"]), num(p["freq_max"]), num(p["e_max"]), num(p["e_min"]),
             "0", "0", "0", "0", "0", num(p["k0"]), num(p["k_avg"]), str(len(cal))]
    for freq, factor in cal:
        parts += [num(freq), num(factor)]
    return parts


def probe_data(dev, arg):
    p = dev.state["probe"]
    if not p["connected"]:
        p = dict(p, product_name="---", production_id="---", ordering_number="---", serial_number="0",
                 connection="CONN_NBASE30", standard_id=0, standard_name="---",
                 cal=[[0, 0]] * 5)
    dual = p["connection"] == "CONN_NBASE32"
    head = ["90" if p["connected"] else "0", "1", q(p["product_name"]), q(p["production_id"]),
            q(p["ordering_number"]), q(p["serial_number"]), ddmmyy(day(p["cal_date"])),
            str(p["cal_interval_months"]), num(p["ref_field"]), p["connection"],
            "Shaped" if p["shaped"] else "Isotropic", str(p["standard_id"]), q(p["standard_name"])]
    # part B is the H channel of an E/H probe; a single-channel probe sends it empty
    part_b = p if dual else dict(p, freq_min=0, freq_max=0, e_max=0, e_min=0)
    return ",".join(head + _probe_part(p, p["field_type"], p["cal"]) +
                    _probe_part(part_b, "H" if dual else p["field_type"], p["cal"]))


def battery(dev, arg):
    return str(int(dev.state["device"]["battery"]))


def power_mode(dev, arg):
    return "POWERINFO_EXT" if dev.state["device"]["power"] == "external" else "BATTERY"


def ehp_mode(dev, arg):
    return dev.state["device"]["ehp_mode"]


def get_date(dev, arg):
    return dev.now().strftime("%d.%m.%y")


def get_time(dev, arg):
    return dev.now().strftime("%H:%M:%S")


def _set_clock(dev, new):
    dev.state["device"]["clock_offset_s"] = round((new - datetime.datetime.now()).total_seconds())
    dev.save()
    return OK


def set_date(dev, arg):
    d = datetime.datetime.strptime(arg.strip(), "%d.%m.%y").date()
    return _set_clock(dev, datetime.datetime.combine(d, dev.now().time()))


def set_time(dev, arg):
    t = datetime.datetime.strptime(arg.strip(), "%H:%M:%S").time()
    return _set_clock(dev, datetime.datetime.combine(dev.now().date(), t))


def get_option(dev, arg):
    options, index = dev.state["device"]["options"], int(arg)
    if not 0 <= index < len(options):
        return 'UNKNOWN,""'
    return '%s,"%s"' % ("UNLOCKED" if options[index]["on"] else "LOCKED", options[index]["name"])


def set_option(dev, arg):
    fields = setups.split_fields(arg)
    options, index = dev.state["device"]["options"], int(fields[0])
    if not 0 <= index < len(options) or len(fields) < 2:
        return ERR_PARAM
    if setups.unquote(fields[1]) != NO_CODE:
        return ERR_OPTION_CODE           # the device takes no activation code
    options[index]["on"] = False         # deactivation, as the program sends it
    dev.save()
    return OK


def activation_code(dev, arg):
    return "1"                           # anything but "0" is a refusal


def check_versions(dev, arg):
    d = dev.state["device"]
    return "OK,%s,OK,%s,OK,%s" % (d["updater_version"], d["updater_version"], d["firmware"])


def part_number(dev, arg):
    return dev.state["device"]["part_number"]


def restore_defaults(dev, arg):
    dev.state["settings"] = setups.default_settings(dev.state["device_type"])
    dev.save()
    return OK


COMMANDS = {
    "@": empty, "BL?": bootloader, "REMOTE?": get_remote, "REMOTE": set_remote, "GUI_FREEZE": gui_freeze,
    "DEVICE_INFO?": device_info, "PROBE_INFO?": probe_info, "PROBE_DS?": probe_data,
    "BATTERY?": battery, "POWER_MODE?": power_mode, "EHP_MODE?": ehp_mode,
    "DATE?": get_date, "DATE": set_date, "TIME?": get_time, "TIME": set_time,
    "DEV_OPTION?": get_option, "DEV_OPTION": set_option, "WPC": activation_code,
    "CHECK_VERSIONS?": check_versions, "V?": part_number, "RESTORE_DEFAULTS": restore_defaults,
    "BAUD115K2": empty, "BAUD57K6": empty,
}
