#!/usr/bin/env python3
"""Stand-in for the program's wallpaper server (http://wallpaper.example), which can't be had here.

It serves the pictures of FOLDER, whose sub-folders 1 ... 11 are the categories, and builds
serverimagelist.xml from that folder on each request: root holds MaxDownLoad (the number of pictures
in the folder), message, then dir1 ... dir11, each with its server address and one element a file.
A file is served at <server>/N/name. It listens on 127.0.0.1 only; the program reaches it as its web
proxy: http_proxy=http://127.0.0.1:PORT. It prints the port it listens on.

Usage: wallpaper_server.py FOLDER [PORT]   (PORT 0 or none: any free port)
"""
import http.server, os, sys, urllib.parse
import xml.etree.ElementTree as ET

FOLDER = os.path.realpath(sys.argv[1])
SERVER = 'http://wallpaper.example/pics'


def pictures(n):
    d = os.path.join(FOLDER, str(n))
    return sorted(f for f in os.listdir(d) if os.path.isfile(os.path.join(d, f))) if os.path.isdir(d) else []


def image_list():
    root = ET.Element('root')
    lists = {n: pictures(n) for n in range(1, 12)}
    total = sum(len(names) for names in lists.values())
    ET.SubElement(root, 'MaxDownLoad').text = str(total)
    ET.SubElement(root, 'message').text = '服务器上共有 %d 张图片。' % total
    for n, names in lists.items():
        d = ET.SubElement(root, 'dir%d' % n)
        ET.SubElement(d, 'server').text = SERVER
        for name in names:
            ET.SubElement(d, 'file').text = name
    return ET.tostring(root, encoding='utf-8', xml_declaration=True)


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        path = urllib.parse.unquote(urllib.parse.urlsplit(self.path).path)
        body = None
        if path == '/serverimagelist.xml':
            body = image_list()
        elif path.startswith('/pics/'):
            file = os.path.realpath(os.path.join(FOLDER, path[len('/pics/'):]))
            if file.startswith(FOLDER + os.sep) and os.path.isfile(file):
                with open(file, 'rb') as f:
                    body = f.read()
        if body is None:
            self.send_error(404)
            return
        self.send_response(200)
        self.send_header('Content-Length', str(len(body)))
        self.end_headers()
        self.wfile.write(body)


if __name__ == '__main__':
    server = http.server.ThreadingHTTPServer(('127.0.0.1', int(sys.argv[2]) if len(sys.argv) > 2 else 0), Handler)
    print(server.server_address[1], flush=True)
    server.serve_forever()
