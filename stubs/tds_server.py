#!/usr/bin/python3
"""Stand-in for the ERP's SQL Server, in Python 3's standard library.

Speaks enough TDS 7.4 on 127.0.0.1 port 1433 for System.Data.SqlClient: the prelogin (no
encryption), any login, and SQL batches. Each connection gets a SQLite database built from
the .sql script named on the command line, built anew whenever the script changes; each
batch runs on it and is answered with its result set (column names, text values, NULL) or
with its error.
Usage: tds_server.py SCRIPT.sql
"""
import socketserver
import sqlite3
import struct
import sys

PRELOGIN, LOGIN7, SQL_BATCH, ATTENTION, REPLY = 0x12, 0x10, 0x01, 0x06, 0x04
DONE_ERROR, DONE_COUNT, DONE_ATTN = 0x02, 0x10, 0x20
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])   # Latin1_General_CI_AS


def b_varchar(text):
    return bytes([len(text)]) + text.encode("utf-16-le")


def us_varchar(text):
    return struct.pack("<H", len(text)) + text.encode("utf-16-le")


def done(status=0, count=0, command=0):
    return b"\xfd" + struct.pack("<HHQ", status, command, count)


def error(message, number=50000):
    body = (struct.pack("<IBB", number, 1, 16) + us_varchar(message)
            + b_varchar("SQLITE") + b_varchar("") + struct.pack("<I", 1))
    return b"\xaa" + struct.pack("<H", len(body)) + body + done(DONE_ERROR)


def prelogin_reply():
    options = [(0x00, bytes([14, 0, 0, 0, 0, 0])),   # version
               (0x01, b"\x02"),                       # encryption not supported
               (0x02, b"\x00"),                       # instance: ours
               (0x04, b"\x00")]                       # no MARS
    offset, head, data = 5 * len(options) + 1, b"", b""
    for token, value in options:
        head += struct.pack(">BHH", token, offset + len(data), len(value))
        data += value
    return head + b"\xff" + data


def login_reply():
    body = (b"\x01" + bytes([0x74, 0x00, 0x00, 0x04]) + b_varchar("SQLite stand-in")
            + bytes([14, 0, 0, 0]))
    return b"\xad" + struct.pack("<H", len(body)) + body + done()


def result_set(cursor):
    if cursor.description is None:
        return done(DONE_COUNT, max(cursor.rowcount, 0))
    names = [column[0] for column in cursor.description]
    out = b"\x81" + struct.pack("<H", len(names))
    for name in names:
        out += struct.pack("<IHBH", 0, 1, 0xE7, 8000) + COLLATION + b_varchar(name)
    rows = cursor.fetchall()
    for row in rows:
        out += b"\xd1"
        for value in row:
            if value is None:
                out += b"\xff\xff"
            else:
                text = str(value)[:4000].encode("utf-16-le")
                out += struct.pack("<H", len(text)) + text
    return out + done(DONE_COUNT, len(rows), 0xC1)


class Connection(socketserver.BaseRequestHandler):
    def receive(self):
        """One whole message: its packet type and its data."""
        data, kind = b"", None
        while True:
            head = self.read(8)
            if head is None:
                return None, None
            kind, status, length = struct.unpack(">BBH", head[:4])
            data += self.read(length - 8) or b""
            if status & 0x01:
                return kind, data

    def read(self, size):
        data = b""
        while len(data) < size:
            part = self.request.recv(size - len(data))
            if not part:
                return None
            data += part
        return data

    def send(self, data):
        size = 4088
        for start in range(0, max(len(data), 1), size):
            last = start + size >= len(data)
            part = data[start:start + size]
            self.request.sendall(struct.pack(">BBHHBB", REPLY, 1 if last else 0, len(part) + 8, 0, 1, 0) + part)

    def database(self):
        """This connection's database, built anew from the script when the script has changed."""
        with open(sys.argv[1], encoding="utf-8") as file:
            script = file.read()
        if script != self.script:
            self.script, self.sqlite = script, sqlite3.connect(":memory:")
            self.sqlite.executescript(script)
        return self.sqlite

    def handle(self):
        self.script = None
        while True:
            kind, data = self.receive()
            if kind is None:
                break
            if kind == PRELOGIN:
                self.send(prelogin_reply())
            elif kind == LOGIN7:
                self.send(login_reply())
            elif kind == ATTENTION:
                self.send(done(DONE_ATTN))
            elif kind == SQL_BATCH:
                headers = struct.unpack("<I", data[:4])[0]
                sql = data[headers:].decode("utf-16-le")
                try:
                    self.send(result_set(self.database().execute(sql)))
                except sqlite3.Error as err:
                    self.send(error(str(err)))
            else:
                self.send(error("Request type %d is not served by this stand-in" % kind))


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


if __name__ == "__main__":
    Server(("127.0.0.1", 1433), Connection).serve_forever()
