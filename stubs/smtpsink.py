#!/usr/bin/env python3
"""Stand-in for the practice's SMTP server: an SMTP sink on 127.0.0.1 that keeps each message it is
given as a file instead of delivering it.

Usage: smtpsink.py [port] [folder]; defaults 2525 and run/mail beside stubs/. Each message is saved as
<folder>/NNNN.eml (0001, 0002, ...): two lines X-Envelope-From and X-Envelope-To, then the message as sent.
Handles EHLO, HELO, AUTH PLAIN and AUTH LOGIN (any credentials are accepted), MAIL, RCPT, DATA, RSET, NOOP
and QUIT; no STARTTLS.
"""
import os, socketserver, sys, threading

PORT = int(sys.argv[1]) if len(sys.argv) > 1 else 2525
DIR = sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(os.path.abspath(__file__)), "..", "run", "mail")
lock = threading.Lock()


def address(arg):
    """The address inside <...> of 'FROM:<a@b> SIZE=1' or 'TO:<a@b>'."""
    value = arg.partition(":")[2].strip()
    return value[1:value.find(">")] if value.startswith("<") else value.split(" ")[0]


def save(sender, recipients, data):
    with lock:
        n = max((int(f[:-4]) for f in os.listdir(DIR) if f.endswith(".eml") and f[:-4].isdigit()), default=0) + 1
        with open(os.path.join(DIR, "%04d.eml" % n), "wb") as f:
            f.write(("X-Envelope-From: %s\r\nX-Envelope-To: %s\r\n" % (sender, ", ".join(recipients))).encode())
            f.write(data)
    return n


class Session(socketserver.StreamRequestHandler):
    def reply(self, text):
        self.wfile.write((text + "\r\n").encode())

    def line(self):
        data = self.rfile.readline()
        if not data:
            raise EOFError
        return data.decode("utf-8", "replace").rstrip("\r\n")

    def handle(self):
        sender, recipients = None, []
        self.reply("220 localhost SMTP sink ready")
        try:
            while True:
                command, _, arg = self.line().partition(" ")
                command = command.upper()
                if command == "EHLO":
                    self.reply("250-localhost\r\n250-AUTH PLAIN LOGIN\r\n250 8BITMIME")
                elif command == "HELO":
                    self.reply("250 localhost")
                elif command == "AUTH":
                    mechanism, _, initial = arg.partition(" ")
                    if mechanism.upper() == "PLAIN":
                        if not initial:
                            self.reply("334 ")
                            self.line()
                    elif mechanism.upper() == "LOGIN":
                        if not initial:
                            self.reply("334 VXNlcm5hbWU6")
                            self.line()
                        self.reply("334 UGFzc3dvcmQ6")
                        self.line()
                    else:
                        self.reply("504 Unrecognized authentication type")
                        continue
                    self.reply("235 Authentication successful")
                elif command == "MAIL":
                    sender, recipients = address(arg), []
                    self.reply("250 OK")
                elif command == "RCPT":
                    if sender is None:
                        self.reply("503 MAIL first")
                        continue
                    recipients.append(address(arg))
                    self.reply("250 OK")
                elif command == "DATA":
                    if not recipients:
                        self.reply("503 RCPT first")
                        continue
                    self.reply("354 End data with <CR><LF>.<CR><LF>")
                    data = []
                    while True:
                        raw = self.rfile.readline()
                        if not raw or raw.rstrip(b"\r\n") == b".":
                            break
                        data.append(raw[1:] if raw.startswith(b".") else raw)
                    n = save(sender, recipients, b"".join(data))
                    sender, recipients = None, []
                    self.reply("250 OK queued as %04d" % n)
                elif command == "RSET":
                    sender, recipients = None, []
                    self.reply("250 OK")
                elif command == "NOOP":
                    self.reply("250 OK")
                elif command == "QUIT":
                    self.reply("221 Bye")
                    return
                else:
                    self.reply("502 Command not implemented")
        except (EOFError, ConnectionError):
            return


if __name__ == "__main__":
    os.makedirs(DIR, exist_ok=True)
    socketserver.ThreadingTCPServer.allow_reuse_address = True
    socketserver.ThreadingTCPServer.daemon_threads = True
    socketserver.ThreadingTCPServer(("127.0.0.1", PORT), Session).serve_forever()
