#!/usr/bin/env python3
# STAND-IN for the results site's upload page, which cannot be had here. It listens on
# 127.0.0.1 only and takes the multipart POST of a results file from the player: when the file
# is a results file (section "results" with quizguid, guid and score) it is stored in the
# results folder and the answer is <result>success</result>, else <result>failure</result>.
# Usage: python3 stubs/results-server.py [--port 8765] [--dir results]
import argparse, os, re
import xml.etree.ElementTree as ET
from email.parser import BytesParser
from email.policy import HTTP
from http.server import BaseHTTPRequestHandler, HTTPServer


def results_of(data):
    """The items of the "results" section, or None when the data is not a results file."""
    try:
        root = ET.fromstring(data)
    except ET.ParseError:
        return None
    items = {i.get('key'): i.get('value') for s in root.iter('section') if s.get('name') == 'results'
             for i in s.iter('item')}
    return items if all(items.get(k) for k in ('quizguid', 'guid', 'score')) else None


class Handler(BaseHTTPRequestHandler):
    protocol_version = 'HTTP/1.1'

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get('Content-Length', 0)))
        head = ('Content-Type: %s\r\n\r\n' % self.headers.get('Content-Type', '')).encode()
        message = BytesParser(policy=HTTP).parsebytes(head + body)
        stored = False
        for part in (message.iter_parts() if message.is_multipart() else []):
            items = results_of(part.get_payload(decode=True) or b'')
            if items:
                name = re.sub(r'[^A-Za-z0-9_]', '', items['quizguid'] + '_' + items['guid']) + '.xml'
                with open(os.path.join(self.server.folder, name), 'wb') as out:
                    out.write(part.get_payload(decode=True))
                stored = True
        reply = b'<result>success</result>' if stored else b'<result>failure</result>'
        self.send_response(200)
        self.send_header('Content-Type', 'text/xml')
        self.send_header('Content-Length', str(len(reply)))
        self.end_headers()
        self.wfile.write(reply)


if __name__ == '__main__':
    args = argparse.ArgumentParser()
    args.add_argument('--port', type=int, default=8765)
    args.add_argument('--dir', default='results')
    options = args.parse_args()
    os.makedirs(options.dir, exist_ok=True)
    server = HTTPServer(('127.0.0.1', options.port), Handler)
    server.folder = options.dir
    server.serve_forever()
