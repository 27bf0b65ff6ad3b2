#!/usr/bin/env python3
"""Stand-in for the book web site that CAmazon searches, for this machine, which can't reach it.

The program reaches it through its own proxy settings (bProxy=True, ProxyUrl=127.0.0.1,
ProxyPort=the port given here), so it receives the absolute URLs that the program asks for.
Every page is made from the request and catalogue.json beside this file:
  /gp/search?field-keywords=K&index=...  results page of the items whose ISBN-10 or ISBN-13
                                         (digits) equals K or whose title contains K
  /dp/ASIN                               detail page; for an adult item without the cookie that
                                         /gp/adult-confirm?asin=ASIN sets, the 18+ warning page;
                                         404 for an item marked "gone" (listed, page removed)
Usage: bookserver.py PORT
"""
import html
import json
import os
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

BASE = "http://www.amazon.co.jp"
COOKIE = "adult-ok=1"

with open(os.path.join(os.path.dirname(os.path.abspath(__file__)), "catalogue.json"), encoding="utf-8") as f:
    CATALOGUE = json.load(f)


def digits(s):
    return "".join(c for c in s if c.isdigit())


def search(keyword):
    key = digits(keyword)
    return [item for item in CATALOGUE
            if (key and key in (digits(item.get("isbn10", "")), digits(item.get("isbn13", ""))))
            or (keyword and keyword in item["title"])]


def results_page(items):
    if not items:
        return "<html><body><h1>検索に一致する商品はありませんでした。</h1></body></html>"
    rows = []
    for item in items:
        e = {k: html.escape(str(v)) for k, v in item.items()}
        rows.append(f'<div class="result"><a class="title" href="{BASE}/dp/{e["asin"]}">{e["title"]}</a>\n'
                    f'<span class="ptBrand">{e["author"]}</span>\n'
                    f'<span class="binding">{e["type"]}</span>  ({e["date"]})</div>')
    return "<html><body>\n" + "\n".join(rows) + "\n</body></html>"


def detail_page(item):
    e = {k: html.escape(str(v)) for k, v in item.items()}
    title = f'Amazon.co.jp：{e["title"]}：{e["author"]}：{e["type"]}'
    lines = []
    if "publisher" in item:
        lines.append(f'<li><b>出版社：</b> {e["publisher"]} ({e["date"]})</li>')
    if "isbn10" in item:
        lines.append(f'<li><b>ISBN-10:</b> {e["isbn10"]}</li>')
        lines.append(f'<li><b>ISBN-13:</b> {e["isbn13"]}</li>')
    else:
        lines.append(f'<li><b>ASIN:</b> {e["asin"]}</li>')
        lines.append(f'<li><b>メーカー型番：</b> {e["model"]}</li>')
    lines.append(f'<li><b>発売日：</b> {e["date"]}</li>')
    lines.append(f'<li><b>商品の寸法：</b>  {e["size"]}</li>')
    mark = " [アダルト]" if item["adult"] else ""
    return (f'<html><head><title>{title}</title>\n<meta name="title" content="{title}" />\n</head><body>\n'
            f'<h1><span id="btAsinTitle">{e["title"]} <span style=\'text-transform: capitalize\'>[{e["type"]}]</span></span>{mark}</h1>\n'
            '<h2>登録情報</h2>\n<ul>\n' + "\n".join(lines) + '\n</ul>\n'
            '<p>この商品の登録情報は出版社から提供されたものです。内容は予告なく変更される場合があります。</p>\n</body></html>')


def warning_page(item):
    return ('<html><body><h1>警告：アダルト商品</h1>\n<p>この商品は18歳以上の方を対象としています。あなたは18歳以上ですか？</p>\n'
            f'<a href="{BASE}/gp/adult-confirm?asin={html.escape(item["asin"])}">はい</a>\n'
            f'<a href="{BASE}/">いいえ</a>\n</body></html>')


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        query = parse_qs(url.query)
        items = {item["asin"]: item for item in CATALOGUE}
        cookie = ""
        if url.path == "/gp/search":
            body = results_page(search(query.get("field-keywords", [""])[0]))
        elif url.path.startswith("/dp/") and url.path[4:] in items and not items[url.path[4:]].get("gone"):
            item = items[url.path[4:]]
            adult_ok = COOKIE in self.headers.get("Cookie", "")
            body = warning_page(item) if item["adult"] and not adult_ok else detail_page(item)
        elif url.path == "/gp/adult-confirm" and query.get("asin", [""])[0] in items:
            body = "<html><body>確認しました。</body></html>"
            cookie = COOKIE + "; path=/"
        else:
            self.send_error(404)
            return
        data = body.encode("utf-8")
        self.send_response(200)
        self.send_header("Content-Type", "text/html; charset=UTF-8")
        self.send_header("Content-Length", str(len(data)))
        if cookie:
            self.send_header("Set-Cookie", cookie)
        self.end_headers()
        self.wfile.write(data)

    def log_message(self, fmt, *args):
        pass


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
