#!/usr/bin/env python3
# Stand-in for the web access site's authentication web service (<site>/Services/AuthenticationService.asmx),
# which SetupHelper's MaxSSRSSettings page calls (GetAddressBooks) to check the web access URL it is given.
# Listens on 127.0.0.1 only and answers the SOAP 1.1 call GetAddressBooks with the address book names given
# on the command line; any other call gets a SOAP fault, any other path 404.
#   python3 stubs/soap-responder.py PORT [ADDRESS_BOOK ...]
# The web access URL to enter is then http://127.0.0.1:PORT/<any folder>.
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from xml.sax.saxutils import escape

ENVELOPE = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">'
            '<soap:Body>{}</soap:Body></soap:Envelope>')


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        self.rfile.read(int(self.headers.get('Content-Length', 0)))
        if not self.path.lower().endswith('/services/authenticationservice.asmx'):
            return self.answer(404, '')
        if self.headers.get('SOAPAction', '').strip('"') == 'http://tempuri.org/GetAddressBooks':
            books = ''.join('<string>{}</string>'.format(escape(b)) for b in sys.argv[2:])
            self.answer(200, ENVELOPE.format('<GetAddressBooksResponse xmlns="http://tempuri.org/"><GetAddressBooksResult>'
                                             + books + '</GetAddressBooksResult></GetAddressBooksResponse>'))
        else:
            self.answer(500, ENVELOPE.format('<soap:Fault><faultcode>soap:Client</faultcode>'
                                             '<faultstring>Unknown SOAPAction</faultstring></soap:Fault>'))

    def answer(self, status, body):
        data = body.encode('utf-8')
        self.send_response(status)
        self.send_header('Content-Type', 'text/xml; charset=utf-8')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)


HTTPServer(('127.0.0.1', int(sys.argv[1])), Handler).serve_forever()
