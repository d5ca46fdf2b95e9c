#!/usr/bin/python3
# Stand-in for the mail server the reports are e-mailed through: Debian's aiosmtpd
# (python3-aiosmtpd) listening on 127.0.0.1, writing every message it accepts as an .eml
# file into a folder, so that a test can read what was sent.
# Usage: smtp-sink.py [port (default 25)] [folder (default /tmp/arksp-mail)]
import os, sys, time, uuid
from aiosmtpd.controller import Controller

PORT = int(sys.argv[1]) if len(sys.argv) > 1 else 25
FOLDER = sys.argv[2] if len(sys.argv) > 2 else "/tmp/arksp-mail"


class FolderHandler:
    async def handle_DATA(self, server, session, envelope):
        os.makedirs(FOLDER, exist_ok=True)
        name = os.path.join(FOLDER, "%d-%s.eml" % (time.time() * 1000, uuid.uuid4().hex[:8]))
        with open(name + ".tmp", "wb") as f:
            f.write(b"X-Envelope-From: " + envelope.mail_from.encode() + b"\r\n")
            f.write(b"X-Envelope-To: " + ", ".join(envelope.rcpt_tos).encode() + b"\r\n")
            f.write(envelope.original_content)
        os.rename(name + ".tmp", name)
        return "250 Message accepted"


controller = Controller(FolderHandler(), hostname="127.0.0.1", port=PORT)
controller.start()
print("smtp-sink on 127.0.0.1:%d writing to %s" % (PORT, FOLDER), flush=True)
try:
    while True:
        time.sleep(3600)
except KeyboardInterrupt:
    controller.stop()
