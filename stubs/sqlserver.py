#!/usr/bin/env python3
"""Stand-in for a SQL Server, for DBConfig's connection test: it speaks just
enough TDS to answer a login (PRELOGIN without encryption, then LOGIN7) and
runs no queries. It accepts one login name, password and database.

Usage: python3 stubs/sqlserver.py PORT LOGIN PASSWORD DATABASE
Listens on 127.0.0.1 only."""
import socket
import struct
import sys
import threading


def packet(kind, payload):
    return struct.pack(">BBHHBB", kind, 1, 8 + len(payload), 0, 1, 0) + payload


def read_message(conn):
    """Payload of the next whole TDS message, and its type (None when closed)."""
    kind, data = None, b""
    while True:
        head = conn.recv(8, socket.MSG_WAITALL)
        if len(head) < 8:
            return None, b""
        kind, status, length = struct.unpack(">BBH", head[:4])
        data += conn.recv(length - 8, socket.MSG_WAITALL) if length > 8 else b""
        if status & 1:
            return kind, data


def b_varchar(text):
    return bytes([len(text)]) + text.encode("utf-16-le")


def token(tag, body):
    return bytes([tag]) + struct.pack("<H", len(body)) + body


def done(status):
    return struct.pack("<BHHQ", 0xFD, status, 0, 0)


def login_fields(data):
    """Login name, password and database of a LOGIN7 payload."""
    def field(index):
        offset, chars = struct.unpack_from("<HH", data, 36 + 4 * index)
        return data[offset:offset + 2 * chars]
    password = bytes((((b ^ 0xA5) << 4) & 0xF0) | ((b ^ 0xA5) >> 4) for b in field(2))
    return (field(1).decode("utf-16-le"), password.decode("utf-16-le"),
            field(8).decode("utf-16-le"))


def error(number, message):
    body = struct.pack("<iBB", number, 1, 14)
    body += struct.pack("<H", len(message)) + message.encode("utf-16-le")
    body += b_varchar("stub") + b_varchar("") + struct.pack("<i", 1)
    return token(0xAA, body) + done(0x02)


def serve(conn, login, password, database):
    with conn:
        kind, _ = read_message(conn)
        if kind != 0x12:
            return
        options = struct.pack(">BHHBHHB", 0, 11, 6, 1, 17, 1, 0xFF)
        conn.sendall(packet(0x04, options + bytes([14, 0, 0, 0, 0, 0]) + b"\x02"))
        kind, data = read_message(conn)
        if kind != 0x10:
            return
        name, secret, db = login_fields(data)
        if name != login or secret != password:
            conn.sendall(packet(0x04, error(18456, f"Login failed for user '{name}'.")))
            return
        if db.lower() != database.lower():
            message = f'Cannot open database "{db}" requested by the login. The login failed.'
            conn.sendall(packet(0x04, error(4060, message)))
            return
        reply = token(0xE3, b"\x01" + b_varchar(db) + b_varchar("master"))
        reply += token(0xAD, b"\x01" + bytes([0x74, 0, 0, 4]) + b_varchar("stub") + bytes([1, 0, 0, 0]))
        conn.sendall(packet(0x04, reply + done(0)))
        while read_message(conn)[0] is not None:
            pass


def main():
    port, login, password, database = int(sys.argv[1]), sys.argv[2], sys.argv[3], sys.argv[4]
    server = socket.socket()
    server.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    server.bind(("127.0.0.1", port))
    server.listen()
    print(f"listening on 127.0.0.1:{port}", flush=True)
    while True:
        conn, _ = server.accept()
        threading.Thread(target=serve, args=(conn, login, password, database), daemon=True).start()


if __name__ == "__main__":
    main()
