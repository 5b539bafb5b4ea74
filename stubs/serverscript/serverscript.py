#!/usr/bin/env python3
"""Stand-in for the server script that GetJsonData and JsonPost post records to.

Listens on 127.0.0.1 (port SERVERSCRIPT_PORT, default 8765). Takes a form post (PersonalID with
persinfo, marrinfo, wifeinfo, addrinfo, fatherinfo, fathermarrinfo, motherinfo and divorceinfo;
or PersonalID with data) or the same fields as a JSON object, checks them, keeps what it got in
the folder SERVERSCRIPT_DATA (default: received/ beside this file) as PersonalID.json, and
answers "msg=...&err=N" in TIS-620: err=0 when the record was kept, a message and a non-zero err
for a bad post.
"""
import json
import os
import re
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import unquote

RECORD_FIELDS = ["persinfo", "marrinfo", "wifeinfo", "addrinfo", "fatherinfo", "fathermarrinfo",
                 "motherinfo", "divorceinfo"]
DATA_DIR = os.environ.get("SERVERSCRIPT_DATA") or os.path.join(os.path.dirname(os.path.abspath(__file__)), "received")


def as_object(value):
    """A field's JSON object, or None. The Linkage Center's text may end in NUL characters."""
    if isinstance(value, dict):
        return value
    try:
        parsed = json.loads(str(value).rstrip("\0 \r\n"))
    except ValueError:
        return None
    return parsed if isinstance(parsed, dict) else None


def check(fields):
    """Returns (err, msg, record)."""
    pid = str(fields.get("PersonalID", "")).strip()
    if not re.fullmatch(r"\d{13}", pid):
        return 1, "เลขประจำตัวประชาชนไม่ถูกต้อง", None
    if "data" in fields:
        data = as_object(fields["data"])
        if data is None:
            return 2, "ไม่มีข้อมูลของ " + pid, None
        return 0, "บันทึกข้อมูลเรียบร้อย", {"PersonalID": pid, "data": data}
    if "persinfo" in fields:
        record = {"PersonalID": pid}
        for name in RECORD_FIELDS:
            value = fields.get(name, "")
            if name == "persinfo" or str(value).strip("\0 "):
                record[name] = as_object(value)
                if record[name] is None:
                    return 3, "ข้อมูล " + name + " ไม่ถูกต้อง", None
        return 0, "บันทึกข้อมูลเรียบร้อย", record
    return 4, "ไม่พบข้อมูลที่ส่งมา", None


def form_fields(text):
    fields = {}
    for pair in text.split("&"):
        name, _, value = pair.partition("=")
        fields[unquote(name)] = unquote(value)
    return fields


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0)).decode("utf-8", "replace")
        if "json" in (self.headers.get("Content-Type") or ""):
            fields = as_object(body) or {}
        else:
            fields = form_fields(body)
        err, msg, record = check(fields)
        if record is not None:
            os.makedirs(DATA_DIR, exist_ok=True)
            with open(os.path.join(DATA_DIR, record["PersonalID"] + ".json"), "w", encoding="utf-8") as f:
                json.dump(record, f, ensure_ascii=False)
        answer = ("msg=%s&err=%d" % (msg, err)).encode("cp874")
        self.send_response(200)
        self.send_header("Content-Type", "text/plain; charset=windows-874")
        self.send_header("Content-Length", str(len(answer)))
        self.end_headers()
        self.wfile.write(answer)

    def log_message(self, fmt, *args):
        sys.stderr.write("serverscript: " + fmt % args + "\n")


if __name__ == "__main__":
    port = int(os.environ.get("SERVERSCRIPT_PORT", "8765"))
    ThreadingHTTPServer(("127.0.0.1", port), Handler).serve_forever()
