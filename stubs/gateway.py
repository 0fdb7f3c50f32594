#!/usr/bin/env python3
"""Stand-in for the SMS HTTP gateways (the SMS Global and SMS Central providers in SMSInfo.vb) and for
any other web page the program fetches (the reachability check in uEmail.CheckMailServer).

An HTTP server on 127.0.0.1 that the program reaches as its http_proxy, so requests carry the absolute
URL. Usage: gateway.py [port] [folder]; defaults 18080 and run/sms beside stubs/. The folder holds:
  balance        the account's credit, a number (none: 0); each message sent takes one
  sent/<n>.txt   each message sent: id, session, provider, username, from, to, sent, then text= (to the end)
  replies/*.txt  a reply waiting: messageid=<session id of the message replied to>, optional
                 received=yyyy-mm-dd hh:mm:ss (else the file's time), optional type= and detail= (then
                 the reply is a 6-field record), then text= (to the end). When collected it moves to
                 replies/collected/ and is not returned again.
Requests to .../http-api.php are answered by their action; any other URL gets a plain page.
"""
import os, re, sys, threading, time
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit, unquote

PORT = int(sys.argv[1]) if len(sys.argv) > 1 else 18080
DIR = sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(os.path.abspath(__file__)), "..", "run", "sms")
SESSION = re.compile(r"[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}")
lock = threading.Lock()


def path(*parts):
    return os.path.join(DIR, *parts)


def read_fields(name):
    """key=value lines; the text key takes the rest of the file."""
    fields, lines = {}, open(name, encoding="utf-8").read().replace("\r\n", "\n").split("\n")
    for i, line in enumerate(lines):
        key, eq, value = line.partition("=")
        if not eq:
            continue
        if key.strip() == "text":
            fields["text"] = "\n".join([value] + lines[i + 1:]).rstrip("\n")
            break
        fields[key.strip()] = value.strip()
    return fields


def balance():
    try:
        return float(open(path("balance")).read().strip() or 0)
    except FileNotFoundError:
        return 0.0


def number(x):
    return "%d" % x if x == int(x) else "%s" % x


def sent_messages():
    os.makedirs(path("sent"), exist_ok=True)
    return {int(f[:-4]): read_fields(path("sent", f)) for f in os.listdir(path("sent")) if f[:-4].isdigit()}


def waiting_replies():
    os.makedirs(path("replies", "collected"), exist_ok=True)
    names = sorted((f for f in os.listdir(path("replies")) if f.endswith(".txt")), key=lambda f: (os.path.getmtime(path("replies", f)), f))
    return [(f[:-4], read_fields(path("replies", f)), os.path.getmtime(path("replies", f))) for f in names]


def send(q, raw):
    central = q.get("maxsplit") == "2"
    if not q.get("to") or not q.get("text"):
        return "ERROR: missing to or text"
    credit = balance()
    if credit < 1:
        return "ERROR: insufficient credit"
    with open(path("balance"), "w") as f:
        f.write(number(credit - 1) + "\n")
    n = max(sent_messages(), default=0) + 1
    session = SESSION.search(raw)
    with open(path("sent", "%d.txt" % n), "w", encoding="utf-8") as f:
        f.write("id=%d\nsession=%s\nprovider=%s\nusername=%s\nfrom=%s\nto=%s\nsent=%s\ntext=%s\n" % (
            n, session.group(0) if session else "", "SMSCENTRAL" if central else "SMSGLOBAL", q.get("username", ""),
            q.get("from", ""), q["to"], time.strftime("%Y-%m-%d %H:%M:%S"), q["text"]))
    return "00000000-0000-0000-0000-000000000000" if central else "OK: 0; Sent queued message ID: %d SMSGlobalMsgID:%d" % (n, n)


def enquiry(q):
    m = next((m for m in sent_messages().values() if q.get("messageid") in (m["id"], m["session"])), None)
    if m is None:
        return "ERROR: unknown message"
    return "<response><outcome>OK</outcome></response>" if m["provider"] == "SMSCENTRAL" else "OK"


def replies():
    records = []
    for name, r, mtime in waiting_replies():
        fields = [r.get("messageid", ""), r.get("text", ""), r.get("received") or time.strftime("%Y-%m-%d %H:%M:%S", time.localtime(mtime))]
        if "type" in r:
            fields += [r["type"], r.get("detail", ""), name]
        records.append("|".join(fields))
    return "~".join(records)


def collect(q):
    done = 0
    for name, r, _ in waiting_replies():
        if q.get("messageid") in (name, r.get("messageid")):
            os.replace(path("replies", name + ".txt"), path("replies", "collected", name + ".txt"))
            done += 1
    return "OK: %d" % done


def answer(q, raw):
    action = q.get("action")
    if action == "getbalance":
        if "country" in q:
            return number(balance())
        return '<?xml version="1.0" encoding="UTF-8"?><response><availablecredits>%s</availablecredits></response>' % number(balance())
    if action == "sendsms":
        return send(q, raw)
    if action == "enquiry":
        return enquiry(q)
    if action in ("readnewmessages", "rcvdsms"):
        return replies()
    if action in ("deletemessage", "setreplycollected"):
        return collect(q)
    return "ERROR: unknown action"


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        if url.path.endswith("/http-api.php"):
            # Values are taken as sent, the last of a repeated name winning ('+' stays '+').
            q = {}
            for part in url.query.split("&"):
                key, _, value = part.partition("=")
                q[unquote(key)] = unquote(value)
            with lock:
                body = answer(q, unquote(url.query))
        else:
            body = "<html><body>OK</body></html>"
        data = body.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    os.makedirs(path("sent"), exist_ok=True)
    os.makedirs(path("replies", "collected"), exist_ok=True)
    ThreadingHTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
