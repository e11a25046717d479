#!/usr/bin/env python3
# A stand-in for the product activation SOAP service (AttivazioneProdotti it/ceamsupport/www/Reference.vb,
# namespace http://www.Ceamsupport.it): it answers AttivaProdotto and AttivaProdottoLicenza with an
# empty result, i.e. it refuses every activation. It never issues a key.
# Usage: licence_server.py PORT [LOGFILE]   (binds 127.0.0.1; one line per call is appended to LOGFILE)
import sys, re, xml.etree.ElementTree as ET
from http.server import HTTPServer, BaseHTTPRequestHandler

NS = "http://www.Ceamsupport.it"
ENV = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">'
       '<soap:Body><{0}Response xmlns="' + NS + '"><{0}Result /></{0}Response></soap:Body></soap:Envelope>')
LOG = sys.argv[2] if len(sys.argv) > 2 else None


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        action = (self.headers.get("SOAPAction") or "").strip('"').rsplit("/", 1)[-1]
        if action not in ("AttivaProdotto", "AttivaProdottoLicenza"):
            self.send_error(500, "unknown SOAPAction")
            return
        call = ET.fromstring(body).find(".//{%s}%s" % (NS, action))
        args = {re.sub(r"^\{.*\}", "", e.tag): e.text or "" for e in (call if call is not None else [])}
        if LOG:
            with open(LOG, "a") as f:
                f.write("%s NumSerie=%s CodAtt=%s Nome=%s Azienda=%s -> refused\n" % (
                    action, args.get("NumSerie", ""), args.get("CodAtt", ""), args.get("Nome", ""), args.get("Azienda", "")))
        out = ENV.format(action).encode()
        self.send_response(200)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(out)))
        self.end_headers()
        self.wfile.write(out)

    def log_message(self, *a):
        pass


if __name__ == "__main__":
    srv = HTTPServer(("127.0.0.1", int(sys.argv[1])), Handler)
    print("licence server on 127.0.0.1:%s (refuses every activation)" % sys.argv[1], flush=True)
    srv.serve_forever()
