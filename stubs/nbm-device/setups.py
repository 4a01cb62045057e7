# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the working settings ("NAME?" / "NAME value"), the nine setup slots of the 550 (SU_ASSIGNMENT?,
# SU_RECALL, SU_SAVE, SU_DELETE, PARSET?, PARSET_SAVE) and the selected standards.
# A setting that belongs to a setup block is kept under its block name (e.g. AVG_TIME as
# iAvrTimeX), so single commands and block commands see the same values.
from devstate import OK, ERR_PARAM

# command, block name (None: not in a setup block), kind, default 550, default 520
TABLE = [
    ("AVG_TIME", "iAvrTimeX", "int", "360", "180"),
    ("FREQ_COR", "eFreqCorr", "str", "OFF", "OFF"),
    ("FREQ", "f64Freq", "float", "900000000", "900000000"),
    ("STND_APPLY", "eApplyStd", "str", "OFF", "OFF"),
    ("STND_SEL", "iStdID", "int", "1", "1"),
    ("ALARM", "eAlmFunc", "str", "OFF", "AMOUNT"),
    ("ALARM_THR_N", "iALiNormal", "int", "50", "3"),
    ("ALARM_THR_S", "iALiShaped", "int", "50", "2"),
    ("AUTO_ZERO", "eAutoZIval", "str", "OFF", "OFF"),
    ("AUTO_POWER", "eAutoPwOff", "str", "OFF", "15"),
    ("AUTO_LIGHT", "eLCDBackLi", "str", "30", "30"),
    ("AUDIO_INDICATOR", "eAudiIndic", "str", "OFF", "OFF"),
    ("SPATIAL_MODE", "eSpAVGMode", "str", "DISCRETE", "NORMAL"),
    ("EH_PROBE_USE", "eCmbPrbUse", "str", "FIXED_COMBI", "FIXED_COMBI"),
    ("EH_PROBE_UNITS", "eCmbPrbUni", "str", "E_H", "E_H"),
    ("RESULT_FORMAT", "eResFormat", "str", "NORMAL", "NORMAL"),
    ("CAL_DATE_CHECK", "eCalDatChk", "str", "ON", "ON"),
    ("HISTORY_TIME", "eHstTScale", "int", "6", "6"),
    ("TIMER_START", "sTmrStart", "str", "OFF", "OFF"),
    ("TIMER_DUR", "sTmrDur", "str", "01:00:00", "01:00:00"),
    ("TIMER_INT", "eTmrIntval", "str", "60", "60"),
    ("CS_COND", "eStoreCond", "str", "UPPER_THRHLD", "UPPER_THRHLD"),
    ("CS_MODE", "eStoreRng", "str", "ALL", "ALL"),
    ("CS_THR_UP_N", "iUpThrNorm", "int", "10", "10"),
    ("CS_THR_UP_S", "iUpThrShpd", "int", "50", "50"),
    ("CS_THR_LOW_N", "iLoThrNorm", "int", "5", "5"),
    ("CS_THR_LOW_S", "iLoThrShpd", "int", "25", "25"),
    ("VOICE", "eVoiceRecr", "str", "ON", "OFF"),
    ("EXT_TRIG", "eExtTrigr", "str", "OFF", "OFF"),
    ("GPS_FORMAT", "eGPSUnit", "str", "DEGDEC", "DEGDEC"),
    ("VOICE_LEVEL", "iAudioLevl", "int", "5", "5"),
    ("TIME_FORMAT", "eTimeFrmt", "str", "24H", "24H"),
    ("DATE_FORMAT", "eDateFrmt", "str", "DD.MM.YY", "DD.MM.YY"),
    ("RESULT_TYPE", "eResType", "str", "ACT", "ACT"),
    ("RESULT_UNIT", "eUnit", "unit", "V/m", "V/m"),
    ("MEAS_VIEW", "eDisplay", "str", "NORMAL", "NORMAL"),
    ("EHP_FIELDTYPE", "eEhpFtype", "str", "E", "E"),
    ("EHP_SPAN", "eEhpSpan", "str", "_2kHz", "_2kHz"),
    ("EHP_FREQMODE", "eEhpFreqmde", "str", "WIDEBAND", "WIDEBAND"),
    ("EHP_RESULT_TYPE", "eEhpResType", "str", "ACT", "ACT"),
    ("EHP_MAGNUNIT", "eEhpMagUnit", "str", "TESLA", "TESLA"),
    ("EHP_AVGSAMPLES", "iEhpAvgSamp", "int", "16", "16"),
    ("EHP_ALARM_THR_S", "iEhpALiStd", "int", "80", "80"),
    ("EHP_ALARM_THR_E", "iEhpALiE", "int", "40", "40"),
    ("EHP_ALARM_THR_H", "iEhpALiH", "int", "40", "40"),
    ("EHP_MEAS_VIEW", "eEhpDisplay", "str", "NORMAL", "NORMAL"),
    ("EHP_STND_SEL", "iEhpStdID", "int", "1", "1"),
    ("SU_LABEL", "sSetupLabel", "label", "Working setup", ""),
    ("EHP_WP_STND_SEL", "iEhpWPStdID", "int", "1", "1"),
    ("EHP_WP_HISTORY_TIME", "eEhpWPhts", "str", "6", "6"),
    (None, "eHpSpan", "str", "_Auto", "_Auto"),
    (None, "eHpFtype", "str", "B_FIELD", "B_FIELD"),
    (None, "eHpFreqmde", "str", "WIDEBAND", "WIDEBAND"),
    (None, "eHpMagUnit", "str", "HP01_mT", "HP01_mT"),
    (None, "eHpResType", "str", "ACT", "ACT"),
    (None, "iHpAvgSamp", "int", "16", "16"),
    (None, "iHpALi", "int", "80", "80"),
    ("SAMPLE_RATE", None, "int", "5", "5"),
    ("CONTRAST", None, "int", "25", "25"),
    ("LANGUAGE", None, "str", "English", "English"),
    ("ALARM_MODE", None, "str", "OFF", "OFF"),
    ("ALARM_THR_H", None, "int", "80", "80"),
    ("ALARM_THR_L", None, "int", "20", "20"),
    ("LOG_RATE", None, "str", "1", "1"),
    ("FIBER_MODE", None, "str", "OFF", "OFF"),
]
BY_COMMAND = {row[0]: row for row in TABLE if row[0]}
BLOCK = [row[1] for row in TABLE if row[1]]          # block names in the program's order
UNITS = ("V/m", "A/m", "mW/cm^2", "W/m^2", "uT")
STANDARD_SELECTIONS = ("STND_SEL", "EHP_STND_SEL", "EHP_WP_STND_SEL")


def default_settings(dev_type):
    col = 3 if dev_type == "550" else 4
    return {row[1] or row[0]: row[col] for row in TABLE}


def valid(kind, value):
    try:
        if kind == "int":
            int(value)
        elif kind == "float":
            float(value)
        elif kind == "unit":
            return value in UNITS
        return value != "" or kind == "label"
    except ValueError:
        return False


def unquote(text):
    text = text.strip()
    return text[1:-1] if len(text) >= 2 and text[0] == text[-1] == '"' else text


def split_fields(text):
    """Splits on commas outside double quotes; quoted fields keep their quotes."""
    fields, cur, quoted = [], "", False
    for ch in text:
        if ch == '"':
            quoted = not quoted
        if ch == "," and not quoted:
            fields.append(cur)
            cur = ""
        else:
            cur += ch
    fields.append(cur)
    return fields


def standard_name(dev, index):
    stnds = dev.state["standards"]
    if index == 0:
        return stnds["user"]["name"]
    if 0 < index <= len(stnds["safety"]):
        return stnds["safety"][index - 1]["name"]
    return "---"


def generic(name):
    """Handler for a plain setting command ("NAME?" or "NAME value"); None for other names."""
    query = name.endswith("?")
    row = BY_COMMAND.get(name[:-1] if query else name)
    if not row:
        return None
    cmd, block, kind = row[0], row[1], row[2]
    key = block or cmd

    def handler(dev, arg):
        settings = dev.state["settings"]
        if query:
            value = settings[key]
            if cmd in STANDARD_SELECTIONS:
                return '%s,"%s"' % (value, standard_name(dev, int(value)))
            return '"%s"' % value if kind == "label" else value
        value = unquote(arg) if kind == "label" else arg.strip()
        if not valid(kind, value):
            return ERR_PARAM
        settings[key] = value
        dev.save()
        return OK
    return handler


def _slot(arg):
    index = int(arg)
    if not 0 <= index < 9:
        raise ValueError(arg)
    return index


def su_assignment(dev, arg):
    return "ON" if dev.state["setups"][_slot(arg)] else "OFF"


def su_recall(dev, arg):
    slot = dev.state["setups"][_slot(arg)]
    if not slot:
        return ERR_PARAM
    dev.state["settings"].update(slot)
    dev.save()
    return OK


def su_save(dev, arg):
    settings = dev.state["settings"]
    dev.state["setups"][_slot(arg)] = {key: settings[key] for key in BLOCK}
    dev.save()
    return OK


def su_delete(dev, arg):
    dev.state["setups"][_slot(arg)] = None
    dev.save()
    return OK


def parset_get(dev, arg):
    index = _slot(arg)
    slot = dev.state["setups"][index] or default_settings(dev.state["device_type"])
    parts = [str(index), str(len(BLOCK))]
    for key in BLOCK:
        value = slot.get(key, "")
        parts += ['"%s"' % key, '"%s"' % value if key == "sSetupLabel" else value]
    return ",".join(parts)


def parset_save(dev, arg):
    """PARSET_SAVE index,length,"name",value,... writes the block into the slot."""
    fields = split_fields(arg)
    index, length = _slot(fields[0]), int(fields[1])
    if len(fields) < 2 + 2 * length:
        return ERR_PARAM
    kinds = {row[1]: row[2] for row in TABLE if row[1]}
    slot = dict(dev.state["setups"][index] or dev.state["settings"])
    for i in range(length):
        key, value = unquote(fields[2 + 2 * i]), fields[3 + 2 * i].strip()
        if key not in kinds or not valid(kinds[key], unquote(value)):
            return ERR_PARAM
        slot[key] = unquote(value)
    dev.state["setups"][index] = {key: slot[key] for key in BLOCK}
    dev.save()
    return OK


COMMANDS = {
    "SU_ASSIGNMENT?": su_assignment, "SU_RECALL": su_recall, "SU_SAVE": su_save,
    "SU_DELETE": su_delete, "PARSET?": parset_get, "PARSET_SAVE": parset_save,
}
