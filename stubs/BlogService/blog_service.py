#!/usr/bin/python3
# A stand-in for the online blog service (SOAP, namespace http://www.blogservice.example/IBlogService)
# that UtenteMDI's ServizioBlog.Service proxy calls: InserisciRecord, InserisciAllarme and
# UpdateAllarme on http://127.0.0.1:PORT/Service.asmx. Each call is appended to RECORD as a JSON line
# {"op", "pass", "idblog", "items": [{field: text}]} and answered "OK".
# Usage: blog_service.py PORT RECORD   (PORT 0 takes a free port; the first line printed names it)
import json, sys, xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, HTTPServer

NS = "http://www.blogservice.example/IBlogService"
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
OPS = {"InserisciRecord": "Rec", "InserisciAllarme": "All", "UpdateAllarme": "All"}
record = sys.argv[2]


def local(tag):
    return tag.split("}")[-1]


class Handler(BaseHTTPRequestHandler):
    def answer(self, code, body):
        data = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
                '</soap:Body></soap:Envelope>' % (SOAP, body)).encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_POST(self):
        try:
            env = ET.fromstring(self.rfile.read(int(self.headers.get("Content-Length", 0))))
            call = env.find("{%s}Body" % SOAP)[0]
            op = local(call.tag)
            if op not in OPS:
                raise ValueError("unknown operation " + op)
            arr = call.find("{%s}%s" % (NS, OPS[op]))
            items = [{local(f.tag): f.text or "" for f in it} for it in (arr if arr is not None else [])]
            with open(record, "a", encoding="utf-8") as f:
                f.write(json.dumps({"op": op, "pass": call.findtext("{%s}Pass" % NS),
                                    "idblog": int(call.findtext("{%s}IDBlog" % NS)), "items": items}) + "\n")
            self.answer(200, '<%sResponse xmlns="%s"><%sResult>OK</%sResult></%sResponse>' % (op, NS, op, op, op))
        except Exception as ex:
            self.answer(500, "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring></soap:Fault>"
                        % str(ex).replace("&", "&amp;").replace("<", "&lt;"))

    def log_message(self, *a):
        pass


server = HTTPServer(("127.0.0.1", int(sys.argv[1])), Handler)
print("ready", server.server_address[1], flush=True)
server.serve_forever()
