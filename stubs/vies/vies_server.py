#!/usr/bin/env python3
"""Stand-in for the VIES checkVat web service (SOAP 1.1, document/literal wrapped).

Usage: python3 vies_server.py <port> [registered.xml]
The client keeps its own URL and reaches this server as its HTTP proxy (http_proxy=http://127.0.0.1:<port>).
A number is valid when registered.xml lists it; an unknown country code gets a SOAP fault.
"""
import datetime, os, sys
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from xml.sax.saxutils import escape

TYPES = "urn:ec.europa.eu:taxud:vies:services:checkVat:types"
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
COUNTRIES = set("AT BE BG CY CZ DE DK EE EL ES FI FR GB HR HU IE IT LT LU LV MT NL PL PT RO SE SI SK XI".split())


def load(path):
    """Registered traders by (country, number): (name, address with its line breaks)."""
    traders = {}
    for t in ET.parse(path).getroot():
        traders[(t.get("country"), t.get("number"))] = (t.get("name"), (t.text or "").strip("\n"))
    return traders


def envelope(body):
    return ('<?xml version="1.0" encoding="UTF-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
            '</soap:Body></soap:Envelope>' % (SOAP, body)).encode("utf-8")


class Handler(BaseHTTPRequestHandler):
    traders = {}

    def do_POST(self):
        request = ET.fromstring(self.rfile.read(int(self.headers.get("Content-Length", 0))))
        country = request.findtext(".//{%s}countryCode" % TYPES) or ""
        number = request.findtext(".//{%s}vatNumber" % TYPES) or ""
        if request.find(".//{%s}checkVat" % TYPES) is None:
            status, body = 500, self.fault("soap:Client", "Only checkVat is served here")
        elif country not in COUNTRIES:
            status, body = 500, self.fault("soap:Server", "INVALID_INPUT")
        else:
            name, address = self.traders.get((country, number), ("---", "---"))
            valid = (country, number) in self.traders
            status, body = 200, envelope(
                '<checkVatResponse xmlns="%s"><countryCode>%s</countryCode><vatNumber>%s</vatNumber>'
                '<requestDate>%s</requestDate><valid>%s</valid><name>%s</name><address>%s</address>'
                '</checkVatResponse>' % (TYPES, escape(country), escape(number), datetime.date.today().isoformat(),
                                         "true" if valid else "false", escape(name), escape(address)))
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def fault(self, code, text):
        return envelope("<soap:Fault><faultcode>%s</faultcode><faultstring>%s</faultstring></soap:Fault>" % (code, text))

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    port = int(sys.argv[1])
    Handler.traders = load(sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(os.path.abspath(__file__)), "registered.xml"))
    ThreadingHTTPServer(("127.0.0.1", port), Handler).serve_forever()
