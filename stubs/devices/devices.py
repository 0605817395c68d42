#!/usr/bin/env python3
"""Stand-in for the network devices XTAdmin manages (device servers, a printer, an unknown host).

Started with a device list (devices.txt: address | MAC | sysDescr | sysLocation | sysName). Every
IPv4 device takes its own address in 127.0.0.0/8 and one device may take ::1. On its address each
device serves:
  UDP 161        SNMPv1 GetRequest, community public: sysDescr, sysLocation, sysName and
                 ifPhysAddress.1 (the MAC as 6 bytes); a request to 127.255.255.255 is answered
                 by every IPv4 device
  UDP 1001       set-IP: b"SETIP" + MAC (6 bytes) + address (4) + mask (4) moves the device named
                 by the MAC to the new address (only within 127.0.0.0/8)
  UDP 69         TFTP write (RFC 1350, octet mode): the device keeps the file and reports its name
                 without extension as the release (fourth field of sysDescr)
  TCP 1002, 1003 the serial ports: what arrives is sent back
  TCP 23         telnet: a greeting naming the device, then every line sent back after a prompt
  TCP 80         HTTP: a page naming the device
Usage: python3 devices.py devices.txt   (binds ports below 1024: run it as root)
"""
import ipaddress
import os
import re
import selectors
import socket
import sys

SYSDESCR = bytes([0x2B, 6, 1, 2, 1, 1, 1, 0])
SYSNAME = bytes([0x2B, 6, 1, 2, 1, 1, 5, 0])
SYSLOCATION = bytes([0x2B, 6, 1, 2, 1, 1, 6, 0])
IFPHYSADDRESS1 = bytes([0x2B, 6, 1, 2, 1, 2, 2, 1, 6, 1])
IP_PKTINFO = 8
BROADCAST = "127.255.255.255"
IAC, WILL, DO = 255, 251, 253

sel = selectors.DefaultSelector()
devices = []


def tlv(tag, body):
    """BER: tag, length (short or long form), value."""
    n = len(body)
    if n < 128:
        return bytes([tag, n]) + body
    size = n.to_bytes((n.bit_length() + 7) // 8, "big")
    return bytes([tag, 0x80 | len(size)]) + size + body


def items(data):
    """The (tag, value) pairs of a BER encoded sequence body."""
    out, i = [], 0
    while i < len(data):
        tag, n = data[i], data[i + 1]
        i += 2
        if n & 0x80:
            k = n & 0x7F
            n = int.from_bytes(data[i:i + k], "big")
            i += k
        out.append((tag, data[i:i + n]))
        i += n
    return out


class Device:
    def __init__(self, ip, mac, descr, location, name):
        self.ip, self.descr, self.location, self.name = ip, descr, location, name
        self.mac = bytes.fromhex(mac.replace(":", "").replace("-", ""))
        self.mask = "255.0.0.0"
        self.firmware = b""
        self.socks = []

    def family(self):
        return socket.AF_INET6 if ":" in self.ip else socket.AF_INET

    def start(self):
        for port, kind in ((161, "snmp"), (1001, "setip"), (69, "tftp")):
            s = socket.socket(self.family(), socket.SOCK_DGRAM)
            s.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
            s.bind((self.ip, port))
            self.register(s, kind)
        for port in (1002, 1003, 23, 80):
            s = socket.socket(self.family(), socket.SOCK_STREAM)
            s.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
            s.bind((self.ip, port))
            s.listen(5)
            self.register(s, "accept", port)

    def register(self, s, kind, *args):
        self.socks.append(s)
        sel.register(s, selectors.EVENT_READ, (kind, self) + args)

    def drop(self, s):
        if s in self.socks:
            self.socks.remove(s)
            sel.unregister(s)
            s.close()

    def stop(self):
        for s in list(self.socks):
            self.drop(s)

    def value(self, oid):
        return {SYSDESCR: self.descr.encode("latin-1"), SYSLOCATION: self.location.encode("latin-1"),
                SYSNAME: self.name.encode("latin-1"), IFPHYSADDRESS1: self.mac}.get(oid)

    def snmp(self, data):
        """The GetResponse to a GetRequest, or None for anything else."""
        (tag, msg), = items(data)
        (_, version), (_, community), (pdu_tag, pdu) = items(msg)
        if tag != 0x30 or community != b"public" or pdu_tag != 0xA0:
            return None
        (_, request_id), _, _, (_, bindings) = items(pdu)
        status, index, answer = 0, 0, []
        for n, (_, binding) in enumerate(items(bindings), 1):
            (_, oid), request_value = items(binding)
            value = self.value(oid)
            if value is None:
                status, index, answer = 2, n, [bindings]
                break
            answer.append(tlv(0x30, tlv(6, oid) + tlv(4, value)))
        pdu = tlv(2, request_id) + tlv(2, bytes([status])) + tlv(2, bytes([index])) + tlv(0x30, b"".join(answer))
        return tlv(0x30, tlv(2, version) + tlv(4, community) + tlv(0xA2, pdu))

    def set_ip(self, data):
        if len(data) < 19 or data[:5] != b"SETIP" or data[5:11] != self.mac:
            return
        ip = socket.inet_ntoa(data[11:15])
        if not ipaddress.ip_address(ip).is_loopback or self.family() != socket.AF_INET:
            return
        self.stop()
        self.ip, self.mask = ip, socket.inet_ntoa(data[15:19])
        self.start()
        print("%s moved to %s/%s" % (self.name, self.ip, self.mask), flush=True)

    def tftp_request(self, data, client):
        transfer = socket.socket(self.family(), socket.SOCK_DGRAM)
        transfer.bind((self.ip, 0))
        parts = data[2:].split(b"\0")
        if data[:2] != b"\0\2" or len(parts) < 2 or parts[1].lower() != b"octet":
            transfer.sendto(b"\0\5\0\4only octet write requests\0", client)
            transfer.close()
            return
        self.register(transfer, "tftpdata", {"file": parts[0].decode("latin-1"), "data": bytearray(),
                                             "block": 1, "client": client})
        transfer.sendto(b"\0\4\0\0", client)

    def tftp_data(self, s, state):
        data, client = s.recvfrom(1024)
        if client != state["client"] or data[:2] != b"\0\3":
            return
        block = int.from_bytes(data[2:4], "big")
        if block == state["block"]:
            state["data"] += data[4:]
            state["block"] = (block + 1) % 65536
        s.sendto(b"\0\4" + data[2:4], client)
        if block == state["block"] - 1 and len(data) - 4 < 512:
            self.firmware = bytes(state["data"])
            fields = self.descr.split(",")
            if len(fields) >= 5:
                fields[3] = " " + os.path.splitext(os.path.basename(state["file"]))[0]
                self.descr = ",".join(fields)
            self.drop(s)
            print("%s took %s (%d bytes)" % (self.name, state["file"], len(self.firmware)), flush=True)

    def tcp(self, conn, port, state):
        data = conn.recv(4096)
        if not data:
            self.drop(conn)
        elif port in (1002, 1003):
            conn.sendall(data)
        elif port == 23:
            state["line"] += re.sub(rb"\xff[\xfb-\xfe].|\xff.", b"", data, flags=re.S)
            while b"\n" in state["line"]:
                line, state["line"] = state["line"].split(b"\n", 1)
                conn.sendall(line.rstrip(b"\r") + b"\r\n> ")
        elif port == 80:
            state["line"] += data
            if b"\r\n\r\n" in state["line"]:
                page = ("<html><head><title>%s</title></head><body><h1>%s</h1><p>%s</p></body></html>"
                        % (self.name, self.name, self.descr)).encode("latin-1")
                conn.sendall(b"HTTP/1.0 200 OK\r\nContent-Type: text/html\r\nContent-Length: %d\r\n\r\n"
                             % len(page) + page)
                self.drop(conn)

    def accept(self, s, port):
        conn, _ = s.accept()
        self.register(conn, "tcp", port, {"line": b""})
        if port == 23:
            greeting = "Welcome to %s (%s)\r\n> " % (self.name, self.descr)
            conn.sendall(bytes([IAC, WILL, 1, IAC, DO, 24]) + greeting.encode("latin-1"))


def main():
    for line in open(sys.argv[1], encoding="utf-8"):
        if line.strip() and not line.startswith("#"):
            device = Device(*[f.strip() for f in line.split("|")])
            device.start()
            devices.append(device)
            print(device.ip, device.name, device.descr)
    wildcard = socket.socket(socket.AF_INET, socket.SOCK_DGRAM)
    wildcard.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    wildcard.setsockopt(socket.IPPROTO_IP, IP_PKTINFO, 1)
    wildcard.bind(("0.0.0.0", 161))
    sel.register(wildcard, selectors.EVENT_READ, ("broadcast", None))
    print("ready", flush=True)
    while True:
        for key, _ in sel.select():
            kind, device, *args = key.data
            try:
                if kind == "broadcast":
                    data, ancillary, _, client = wildcard.recvmsg(2048, 64)
                    if any(socket.inet_ntoa(a[2][8:12]) == BROADCAST for a in ancillary):
                        for d in devices:
                            reply = d.snmp(data) if d.family() == socket.AF_INET else None
                            if reply:
                                d.socks[0].sendto(reply, client)
                elif kind == "accept":
                    device.accept(key.fileobj, *args)
                elif kind == "tcp":
                    device.tcp(key.fileobj, *args)
                elif kind == "tftpdata":
                    device.tftp_data(key.fileobj, *args)
                else:
                    data, client = key.fileobj.recvfrom(2048)
                    if kind == "snmp":
                        reply = device.snmp(data)
                        if reply:
                            key.fileobj.sendto(reply, client)
                    elif kind == "setip":
                        device.set_ip(data)
                    elif kind == "tftp":
                        device.tftp_request(data, client)
            except Exception as e:
                print("error:", e, file=sys.stderr)
                if kind == "tcp":
                    device.drop(key.fileobj)


if __name__ == "__main__":
    main()
