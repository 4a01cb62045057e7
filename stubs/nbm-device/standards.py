# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# limit-value standards. STND_DS? 0 reads the user standard, STND_DS? n (n >= 1) the n-th safety
# standard; STND_DS adds a safety standard, STND_DS_USER replaces the user standard,
# STND_DELETE_ALL / STND_DELETE_LAST remove safety standards. The wire form is
# "name",E start,E count,(frequency,value,steepness)...,H start,H count,(...)...
from devstate import OK, ERR_PARAM, num
from setups import split_fields, unquote

MAX_SAFETY = 20


def to_text(stnd):
    parts = ['"%s"' % stnd["name"]]
    for field in ("e", "h"):
        parts += [num(stnd[field + "_start"]), str(len(stnd[field]))]
        for seg in stnd[field]:
            parts += [num(x) for x in seg]
    return ",".join(parts)


def from_text(text):
    fields = split_fields(text)
    stnd, i = {"name": unquote(fields[0])}, 1
    for field in ("e", "h"):
        stnd[field + "_start"] = float(fields[i])
        count = int(fields[i + 1])
        i += 2
        stnd[field] = [[float(x) for x in fields[i + 3 * k:i + 3 * k + 3]] for k in range(count)]
        if count < 0 or any(len(seg) != 3 for seg in stnd[field]):
            raise ValueError(text)
        i += 3 * count
    return stnd


def get(dev, arg):
    stnds, index = dev.state["standards"], int(arg)
    if index == 0:
        return to_text(stnds["user"])
    if index < 0:
        raise IndexError(index)
    return to_text(stnds["safety"][index - 1])


def add(dev, arg):
    safety = dev.state["standards"]["safety"]
    if len(safety) >= MAX_SAFETY:
        return ERR_PARAM
    safety.append(from_text(arg))
    dev.save()
    return OK


def set_user(dev, arg):
    dev.state["standards"]["user"] = from_text(arg)
    dev.save()
    return OK


def delete_all(dev, arg):
    dev.state["standards"]["safety"] = []
    dev.save()
    return OK


def delete_last(dev, arg):
    safety = dev.state["standards"]["safety"]
    if not safety:
        return ERR_PARAM
    safety.pop()
    dev.save()
    return OK


COMMANDS = {"STND_DS?": get, "STND_DS": add, "STND_DS_USER": set_user,
            "STND_DELETE_ALL": delete_all, "STND_DELETE_LAST": delete_last}
