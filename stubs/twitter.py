#!/usr/bin/env python3
"""Stand-in for the Twitter web service, for the calls that TwitterAPI makes and no more.

python3 stubs/twitter.py COMMAND [ARGS...] listens on 127.0.0.1 as an HTTP proxy, makes a
self-signed certificate for twitter.com, and runs COMMAND with http_proxy, https_proxy and
SSL_CERT_FILE pointing twitter.com at itself; it exits with COMMAND's exit code. Accounts come
from accounts.txt beside it; posted statuses live in memory for the run, newest first."""
import base64, http.server, os, socketserver, ssl, subprocess, sys, tempfile, threading, time
from urllib.parse import parse_qs, urlsplit
from xml.sax.saxutils import escape

HERE = os.path.dirname(os.path.abspath(__file__))
ACCOUNTS = {}  # screen name -> (password, screen names that it follows)
with open(os.path.join(HERE, 'accounts.txt')) as data:
    for line in data:
        if line.split():
            name, password, *follows = line.split()
            ACCOUNTS[name] = (password, follows)
STATUSES = []  # (screen name, text, time), newest first
LOCK = threading.Lock()
CHALLENGE = [('WWW-Authenticate', 'Basic realm="Twitter API"')]


def status_xml(name, text, posted):
    created = time.strftime('%a %b %d %H:%M:%S +0000 %Y', time.gmtime(posted))
    return (f'<status>\n<created_at>{created}</created_at>\n<text>{escape(text)}</text>\n'
            f'<user>\n<screen_name>{name}</screen_name>\n</user>\n</status>\n')


def statuses_xml(statuses):
    return '<statuses type="array">\n' + ''.join(status_xml(*s) for s in statuses) + '</statuses>\n'


class Handler(http.server.BaseHTTPRequestHandler):
    protocol_version = 'HTTP/1.1'

    def log_message(self, *args):
        pass

    def answer(self, code, body='', headers=()):
        data = ('<?xml version="1.0" encoding="UTF-8"?>\n' + body).encode() if body else b''
        self.send_response(code)
        for header in headers:
            self.send_header(*header)
        self.send_header('Content-Type', 'application/xml; charset=utf-8')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def signed_in(self):
        kind, _, value = self.headers.get('Authorization', '').partition(' ')
        try:
            name, _, password = base64.b64decode(value).decode().partition(':')
        except ValueError:
            return None
        return name if kind == 'Basic' and ACCOUNTS.get(name, (None,))[0] == password else None

    def do_CONNECT(self):
        self.send_response(200)
        self.end_headers()
        self.request = TLS.wrap_socket(self.request, server_side=True)
        self.setup()

    def do_GET(self):
        url = urlsplit(self.path)
        query = {key: values[0] for key, values in parse_qs(url.query).items()}
        if url.path == '/statuses/public_timeline.xml':
            with LOCK:
                return self.answer(200, statuses_xml(STATUSES))
        if url.path not in ('/statuses/user_timeline.xml', '/statuses/friends.xml'):
            return self.answer(404)
        if not self.signed_in():
            return self.answer(401, headers=CHALLENGE)
        name = query.get('screen_name')
        if name not in ACCOUNTS:
            return self.answer(404)
        if url.path == '/statuses/friends.xml':
            users = ''.join(f'<user>\n<screen_name>{friend}</screen_name>\n</user>\n' for friend in ACCOUNTS[name][1])
            return self.answer(200, '<users type="array">\n' + users + '</users>\n')
        with LOCK:
            own = [s for s in STATUSES if s[0] == name][:int(query.get('count', 20))]
        self.answer(200, statuses_xml(own))

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get('Content-Length', 0))).decode()
        if urlsplit(self.path).path != '/statuses/update.xml':
            return self.answer(404)
        name = self.signed_in()
        if not name:
            return self.answer(401, headers=CHALLENGE)
        status = (name, parse_qs(body, keep_blank_values=True).get('status', [''])[0], time.time())
        with LOCK:
            STATUSES.insert(0, status)
        self.answer(200, status_xml(*status))


if __name__ == '__main__':
    with tempfile.TemporaryDirectory() as folder:
        cert, key, bundle = (os.path.join(folder, f) for f in ('cert.pem', 'key.pem', 'bundle.pem'))
        subprocess.run(['openssl', 'req', '-x509', '-newkey', 'rsa:2048', '-nodes', '-days', '2', '-subj', '/CN=twitter.com',
                        '-addext', 'subjectAltName=DNS:twitter.com', '-keyout', key, '-out', cert],
                       check=True, capture_output=True)
        TLS = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        TLS.load_cert_chain(cert, key)
        with open(bundle, 'w') as out:
            for name in (os.environ.get('SSL_CERT_FILE') or ssl.get_default_verify_paths().cafile, cert):
                if name and os.path.exists(name):
                    out.write(open(name).read() + '\n')
        server = socketserver.ThreadingTCPServer(('127.0.0.1', 0), Handler)
        server.daemon_threads = True
        threading.Thread(target=server.serve_forever, daemon=True).start()
        proxy = f'http://127.0.0.1:{server.server_address[1]}'
        sys.exit(subprocess.run(sys.argv[1:], env=dict(os.environ, http_proxy=proxy, https_proxy=proxy, SSL_CERT_FILE=bundle)).returncode)
