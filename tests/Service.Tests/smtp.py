# Test setup: a local SMTP server (Debian's python3-aiosmtpd) that accepts any AUTH login without TLS
# and stores each message it receives as a file in the folder given.
# usage: /usr/bin/python3 smtp.py PORT FOLDER
import os, sys, time, uuid
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult

class Guardar:
    async def handle_DATA(self, server, session, envelope):
        name = os.path.join(sys.argv[2], '%d_%s.eml' % (time.time() * 1000, uuid.uuid4().hex[:6]))
        with open(name, 'wb') as f:
            f.write(envelope.original_content or envelope.content)
        return '250 OK'

os.makedirs(sys.argv[2], exist_ok=True)
c = Controller(Guardar(), hostname='127.0.0.1', port=int(sys.argv[1]),
               authenticator=lambda *a: AuthResult(success=True), auth_require_tls=False)
c.start()
print('smtp on 127.0.0.1:%s, mail in %s' % (sys.argv[1], sys.argv[2]), flush=True)
try:
    while True:
        time.sleep(3600)
finally:
    c.stop()
