# Stand-in for SQL Server: answers the TDS that Mono's SqlClient sends and runs each statement on a SQLite file.
import socketserver, sqlite3, struct, sys


def text(s):
    return bytes([len(s)]) + s.encode('utf-16le')


def done(count):
    return b'\xfd\x10\0\0\0' + struct.pack('<Q', count)


def run(db, m):
    p = struct.unpack_from('<I', m)[0] + 6
    values = []
    while p < len(m):
        n = m[p] * 2
        size, = struct.unpack_from('<H', m, p + n + 10)
        name = m[p + 3:p + 1 + n].decode('utf-16le')
        p += n + 12
        values.append((name, None if size == 0xFFFF else m[p:p + size].decode('utf-16le')))
        p += size % 0xFFFF
    cur = db.execute(values[0][1], dict(values[2:]))
    if not cur.description:
        return done(cur.rowcount)
    out = b'\x81' + struct.pack('<H', len(cur.description))
    for c in cur.description:
        out += b'\0\0\0\0\1\0\xe7\x40\x1f\x09\x04\xd0\0\x34' + text(c[0])
    rows = cur.fetchall()
    for row in rows:
        out += b'\xd1'
        for v in row:
            out += b'\xff\xff' if v is None else struct.pack('<H', len(str(v)) * 2) + str(v).encode('utf-16le')
    return out + done(len(rows))


class Handler(socketserver.StreamRequestHandler):
    def handle(self):
        db = sqlite3.connect(sys.argv[1], isolation_level=None)
        while True:
            m = b''
            while True:
                h = self.rfile.read(8)
                if len(h) < 8:
                    return
                m += self.rfile.read(struct.unpack('>H', h[2:4])[0] - 8)
                if h[1] & 1:
                    break
            if h[0] == 0x12:
                r = b'\0\0\x0b\0\x06\x01\0\x11\0\x01\xff' + bytes(6) + b'\x02'
            elif h[0] == 0x10:
                r = b'\xe3\x08\0\x07\x05\x09\x04\xd0\0\x34\0\xad\x0c\0\x01\x74\0\0\x04' + text('S') + bytes(4) + done(0)
            else:
                r = run(db, m)
            self.wfile.write(b'\x04\x01' + struct.pack('>H', len(r) + 8) + b'\0\0\x01\0' + r)


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = daemon_threads = True


Server(('127.0.0.1', 1433), Handler).serve_forever()
