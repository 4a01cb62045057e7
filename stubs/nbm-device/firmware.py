# Stand-in for the meter (a device), written from the protocol the program's code speaks:
# the firmware updater. UPDATE_FW switches to updater 1 ("Firmware updater 1 initialized", no
# terminator); there "S;" switches between updater 1 and 2, "E;" starts the firmware again,
# "F;" / "U;" receive a firmware / updater image by XModem-1k (CRC-CCITT), "@;" and "BL?;" answer as
# the updater does. A received image is checked block by block and acknowledged; the device keeps
# its firmware, as it cannot run the image (the state records what arrived).
import binascii
import datetime
import time

STX, EOT, ACK, NAK, CAN = 0x02, 0x04, 0x06, 0x15, 0x18


def banner(dev):
    dev.write("Firmware updater %d initialized" % dev.updater)


def update_fw(dev, arg):
    dev.updater = 1
    banner(dev)
    return None


def receive(dev, what):
    """XModem-1k receiver: 'C' until the first block, ACK per good block, ACK on EOT."""
    buf, image, expected, last_c = bytearray(), bytearray(), 1, 0.0
    deadline = time.time() + 60
    while time.time() < deadline:
        if expected == 1 and time.time() - last_c >= 1.0:
            dev.write_raw(b"C")
            last_c = time.time()
        buf += dev.read_raw(0.2) or b""
        while buf:
            if buf[0] == EOT:
                dev.write_raw(bytes([ACK]))
                dev.state["device"]["last_transfer"] = {
                    "what": what, "bytes": len(image), "crc": binascii.crc_hqx(bytes(image), 0),
                    "time": datetime.datetime.now().isoformat(timespec="seconds")}
                dev.save()
                return
            if buf[0] == CAN:
                return
            if buf[0] != STX:
                del buf[0]
                continue
            if len(buf) < 1029:
                break
            block, data, crc = buf[1:3], bytes(buf[3:1027]), buf[1027] << 8 | buf[1028]
            del buf[:1029]
            if block[0] ^ block[1] != 0xFF or binascii.crc_hqx(data, 0) != crc:
                dev.write_raw(bytes([NAK]))
                continue
            if block[0] == expected & 0xFF:
                image += data
                expected += 1
            deadline = time.time() + 10
            dev.write_raw(bytes([ACK]))


def updater_command(dev, name, arg):
    """A command while the updater runs."""
    if name == "S":
        dev.updater = 3 - dev.updater
        banner(dev)
    elif name == "E":
        dev.updater = None
        if dev.state["device"].get("in_updater"):
            dev.state["device"]["in_updater"] = False
            dev.save()
    elif name in ("F", "U"):
        receive(dev, "firmware" if name == "F" else "updater")
    elif name == "@":
        dev.write("%s;" % dev.state["device_type"])
    elif name == "BL?":
        dev.write("BL%d,JALVANOR%s,%s;" % (dev.updater, dev.state["device_type"],
                                          dev.state["device"]["updater_version"]))
    else:
        dev.write("0;")


COMMANDS = {"UPDATE_FW": update_fw}
