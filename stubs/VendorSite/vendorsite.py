# Stand-in for the vendor's web site that PrinoZa and Backup call at gMainSite: registration and
# licence check (always refused), cloud sync of statements, files, tables and databases per
# account, form export and import, the log and the help pages. Standard library only.
# Besides the forms uploaded to it, it serves the default forms in forms/<FormID>/ (info.txt and the
# form's client.txt / service.txt in the program's own form-definition lines), zipped on request.
# Usage: python3 vendorsite.py PORT DATAFOLDER   (listens on 127.0.0.1 only)
import html, io, json, os, re, secrets, sys, threading, time, zipfile, zlib
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlsplit

DATA = ''
CATALOGUE = os.path.join(os.path.dirname(os.path.abspath(__file__)), 'forms')
LOCK = threading.Lock()
PENDING = {}  # (kind, file name) -> what the info call announced, until the upload comes
REFUSED = 'OK=0;;Error=Registration refused;;'


def unhex(v):  # the callers send every value through ToHex
    try:
        return bytes.fromhex(v).decode('latin-1')
    except ValueError:
        return ''


def now():
    return time.strftime('%Y-%m-%d %H:%M:%S')


def account(q):
    """The account of acn/acp: made on first use with that password, refused with another."""
    acn, acp = q.get('acn', ''), q.get('acp', '')
    if not unhex(acn) or not unhex(acp):
        return None
    folder = os.path.join(DATA, acn.upper())
    path = os.path.join(folder, 'account.json')
    acc = {'acn': acn, 'acp': acp, 'files': [], 'confirmed': {}}
    if os.path.exists(path):
        with open(path) as f:
            acc = json.load(f)
        if acc['acp'] != acp:
            return None
    acc['folder'] = folder
    return acc


def save(acc):
    os.makedirs(acc['folder'], exist_ok=True)
    with open(os.path.join(acc['folder'], 'account.json'), 'w') as f:
        json.dump({k: v for k, v in acc.items() if k != 'folder'}, f)


def announce(kind, name, acc, q, **extra):
    PENDING[(kind, name)] = dict(acn=acc['acn'], acp=acc['acp'], cid=unhex(q.get('sync_cid', '')),
                                 size=unhex(q.get('size', '')), crc=unhex(q.get('crc', '')), **extra)
    return 'OK=1;;'


def send_info(kind):
    def call(q, acc):
        rsid, cid, tid = (unhex(q.get(k, '')) for k in ('sync_rsid', 'sync_cid', 'sync_tid'))
        if kind != 'file':
            return announce(kind, f'{rsid}--{cid}--{tid}.sync', acc, q)
        fid = unhex(q.get('sync_fid', ''))
        if any(r['kind'] == 'file' and r.get('fid') == fid and r['crc'] == unhex(q.get('crc', ''))
               for r in acc['files']):
            return 'OK=0;;NoSend;;'  # the site holds this file already
        return announce(kind, f'{rsid}--{cid}--{tid}-FN{fid}.sync', acc, q, fid=fid)
    return call


def send_db_info(q, acc):
    # A database snapshot is refused while others have sent changes that this computer has not
    # received yet (its sync time is older), so it can't overwrite them.
    stid, cid = re.sub(r'\D', '', unhex(q.get('sync_stid', ''))), unhex(q.get('sync_cid', ''))
    if any(r['kind'] in ('sync', 'database') and r['cid'] != cid and re.sub(r'\D', '', r['time']) > stid
           for r in acc['files']):
        return 'OK=0;;NoSend;;'
    name, t = 'db' + secrets.token_hex(16) + '.zip', now()
    announce('database', name, acc, q, time=t)
    return f'OK=1;;SyncDateTime={t};;filename={name};;'


def newer(acc, kind, q):
    since, cid = unhex(q.get('sync_dt', '')), unhex(q.get('sync_cid', ''))
    return [r for r in acc['files'] if r['kind'] == kind and r['time'] >= since and r['cid'] != cid]


def receive_info(kind):
    def call(q, acc):
        files = newer(acc, kind, q)
        out = f'FileCount={len(files)};;SyncDateTime={now()};;'
        for i, r in enumerate(files):
            out += f"FileName{i}={r['name']};;"
            if kind == 'sync':  # the statements come inline, between FS;;<br> and <br>FE;;
                with open(os.path.join(acc['folder'], kind, r['name']), encoding='latin-1') as f:
                    out += 'FS;;<br>' + f.read() + '<br>FE;;'
        return out
    return call


def receive_file_ids(q, acc):
    return 'OK=1;;Files=|' + ''.join(r['fid'] + '|' for r in acc['files'] if r['kind'] == 'file') + ';;'


def receive_db_info(q, acc):
    dbs = [r for r in acc['files'] if r['kind'] == 'database']
    fresh = unhex(q.get('sync_fi', '')) == '1'
    if dbs and (fresh or (dbs[-1]['time'] > unhex(q.get('sync_dt', ''))
                          and dbs[-1]['cid'] != unhex(q.get('sync_cid', '')))):
        return f"Database={dbs[-1]['name']};;"
    return 'Database=;;'


def confirm(kind):
    def call(q, acc):
        acc['confirmed'][kind + ':' + unhex(q.get('sync_cid', ''))] = unhex(q.get('sync_edt', ''))
        save(acc)
        return 'OK=1;;'
    return call


def upload(kind, name, data):
    p = PENDING.pop((kind, name), None)
    if p is None or kind in ('sync', 'file', 'table') and (
            str(len(data)) != p['size'] or '%X' % zlib.crc32(data) != p['crc'].upper()):
        return 'OK=0;;'
    if kind == 'form':
        folder, forms = os.path.join(DATA, 'forms'), load_forms()
        forms = [f for f in forms if f['FormID'] != p['FormID']] + [dict(p, file=name)]
    else:
        acc = account(p)
        if acc is None:
            return 'OK=0;;'
        folder = os.path.join(acc['folder'], kind)
        stem, n = name[:-len('.sync')], 1
        while kind == 'sync' and os.path.exists(os.path.join(folder, name)):  # a later send in the same minute
            n += 1                                                             # keeps the earlier one
            name = f'{stem}-{n}.sync'
        acc['files'].append(dict(kind=kind, name=name, cid=p['cid'], crc=p['crc'],
                                 time=p.get('time') or now(), fid=p.get('fid', '')))
    os.makedirs(folder, exist_ok=True)
    with open(os.path.join(folder, name), 'wb') as f:
        f.write(data)
    if kind == 'form':
        with open(os.path.join(folder, 'forms.json'), 'w') as f:
            json.dump(forms, f)
    else:
        save(acc)
    return 'OK=1;;'


def load_forms():
    path = os.path.join(DATA, 'forms', 'forms.json')
    if not os.path.exists(path):
        return []
    with open(path) as f:
        return json.load(f)


def catalogue():
    """The default forms, each a folder named by its FormID, listed as the uploaded ones are."""
    forms = []
    for fid in sorted(os.listdir(CATALOGUE)) if os.path.isdir(CATALOGUE) else []:
        with open(os.path.join(CATALOGUE, fid, 'info.txt'), encoding='latin-1') as f:
            info = dict(re.findall(r'(\w+)=([^;\r\n]*);;', f.read()))
        forms.append(dict(IDCode=info.get('IDCode', ''), FormID=fid, FormName=info.get('FormName', ''),
                          Category='General', file=fid + '.zip'))
    return forms


def catalogue_zip(name):
    """The zip of a default form: its files with the CRLF line ends that the program reads."""
    folder = os.path.join(CATALOGUE, name[:-4])
    if not name.endswith('.zip') or not os.path.isdir(folder):
        return None
    buf = io.BytesIO()
    with zipfile.ZipFile(buf, 'w', zipfile.ZIP_DEFLATED) as z:
        for fn in sorted(os.listdir(folder)):
            with open(os.path.join(folder, fn), 'rb') as f:
                z.writestr(fn, f.read().replace(b'\r\n', b'\n').replace(b'\n', b'\r\n'))
    return buf.getvalue()


def all_forms():  # an uploaded form stands before the default form of the same FormID
    forms = load_forms()
    return forms + [f for f in catalogue() if f['FormID'] not in {u['FormID'] for u in forms}]


def send_form_info(q):
    name = 'form' + secrets.token_hex(16) + '.zip'
    general = unhex(q.get('general', '')) in ('1', '-1', 'True')
    PENDING[('form', name)] = dict(IDCode=unhex(q.get('idcode', '')), FormID=unhex(q.get('formid', '')),
                                   FormName=unhex(q.get('formname', '')),
                                   Category='General' if general else 'Organisation')
    return f'OK=1;;filename={name};;'


def import_forms(q):
    forms = all_forms()
    cats = sorted({f['Category'] for f in forms})
    out = f'OK=1;;TotalCategory={len(cats)};;' + ''.join(f'Category{i}={c};;' for i, c in enumerate(cats))
    out += f'TotalForms={len(forms)};;'
    for i, f in enumerate(forms):
        out += f"FormName{i}={f['FormName']};;FormID{i}={f['FormID']};;FormCategory{i}={f['Category']};;"
    return out


def get_form(q, host):
    idcode, formid = unhex(q.get('idcode', '')), unhex(q.get('formid', ''))
    for f in all_forms():
        if (idcode and f['IDCode'] == idcode) or (formid and f['FormID'] == formid):
            return f"OK=1;;link=http://{host}/gcd_form/{f['file']};;"
    return 'OK=0;;'


def send_log(q):
    os.makedirs(os.path.join(DATA, 'logs'), exist_ok=True)
    with open(os.path.join(DATA, 'logs', (q.get('idrs', '') or '0') + '.log'), 'a', encoding='latin-1') as f:
        f.write(now() + ' ' + unhex(q.get('log', '')) + '\n')
    return 'OK=1;;'


def page(title, text):
    return f'<html><head><title>{title}</title></head><body><h1>{title}</h1><p>{html.escape(text)}</p></body></html>'


ACCOUNT_CALLS = {
    'gcd_sendsyncinfo.php': send_info('sync'), 'gcd_sendsyncfileinfo.php': send_info('file'),
    'gcd_sendsynctableinfo.php': send_info('table'), 'gcd_send_db_syncinfo.php': send_db_info,
    'gcd_receivesyncinfo_v2.php': receive_info('sync'), 'gcd_receivesyncfileinfo.php': receive_info('file'),
    'gcd_receivesynctableinfo.php': receive_info('table'), 'gcd_receivesyncfile_id.php': receive_file_ids,
    'gcd_receive_db_syncinfo.php': receive_db_info, 'gcd_confirmsync.php': confirm('sync'),
    'gcd_confirmsyncfile.php': confirm('file'), 'gcd_confirmsynctable.php': confirm('table'),
}
UPLOADS = {'gcd_uploadsync.php': 'sync', 'gcd_uploadsyncfile.php': 'file', 'gcd_uploadsynctable.php': 'table',
           'gcd_upload_db_sync.php': 'database', 'gcd_uploadform.php': 'form'}
DOWNLOADS = {'gcd_sync_file': 'file', 'gcd_sync_table': 'table', 'gcd_sync_database': 'database'}


class Site(BaseHTTPRequestHandler):
    protocol_version = 'HTTP/1.1'  # answers "Expect: 100-continue" of WebClient.UploadFile

    def answer(self, body, status=200, ctype='text/html'):
        body = body.encode('latin-1') if isinstance(body, str) else body
        self.send_response(status)
        self.send_header('Content-Type', ctype)
        self.send_header('Content-Length', str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def do_GET(self):
        url = urlsplit(self.path)
        q = {k: v[0] for k, v in parse_qs(url.query, keep_blank_values=True).items()}
        parts = url.path.strip('/').split('/')
        with LOCK:
            if parts[0] in ('gcd_getreg.php', 'gcd_getresponse.php', 'gcd_updatereg.php'):
                return self.answer(REFUSED)
            if parts[0] in ACCOUNT_CALLS:
                acc = account(q)
                return self.answer('Error' if acc is None else ACCOUNT_CALLS[parts[0]](q, acc))
            if len(parts) == 2 and (parts[0] in DOWNLOADS or parts[0] == 'gcd_form') and re.fullmatch(r'[\w.-]+', parts[1]):
                folders = [os.path.join(DATA, 'forms')] if parts[0] == 'gcd_form' else \
                    [os.path.join(DATA, d, DOWNLOADS[parts[0]]) for d in os.listdir(DATA)]
                for p in filter(os.path.isfile, (os.path.join(d, parts[1]) for d in folders)):
                    with open(p, 'rb') as f:
                        return self.answer(f.read(), ctype='application/octet-stream')
                data = catalogue_zip(parts[1]) if parts[0] == 'gcd_form' else None
                if data:
                    return self.answer(data, ctype='application/octet-stream')
            calls = {'gcd_sendforminfo.php': send_form_info, 'gcd_importforms.php': import_forms,
                     'gcd_sendlog.php': send_log, 'gcd_getform.php': lambda q: get_form(q, self.headers['Host'])}
            if parts[0] in calls:
                return self.answer(calls[parts[0]](q))
        if parts[0] == 'gcd_login.php':
            return self.answer(page('My Account', f"Registration {unhex(q.get('idrs', '')) or '0'}: not registered."))
        if parts[0] == 'csmflex_help.php' or parts[0].endswith('.html'):
            return self.answer(page('Help', unhex(q.get('name', '')) or parts[0]))
        self.answer('Not found', 404)

    def do_POST(self):  # WebClient.UploadFile: multipart/form-data, one part "file"
        data = self.rfile.read(int(self.headers.get('Content-Length', 0)))
        m = re.search(r'boundary="?([^";]+)', self.headers.get('Content-Type', ''))
        kind = UPLOADS.get(urlsplit(self.path).path.strip('/'))
        if not m or not kind:
            return self.answer('Not found', 404)
        for part in data.split(b'--' + m.group(1).encode())[1:-1]:
            head, _, body = part.partition(b'\r\n\r\n')
            name = re.search(rb'filename="([^"]*)"', head)
            if name:
                with LOCK:
                    return self.answer(upload(kind, re.split(r'[\\/]', name.group(1).decode('latin-1'))[-1], body[:-2]))
        self.answer('OK=0;;')


if __name__ == '__main__':
    DATA = os.path.abspath(sys.argv[2])
    os.makedirs(DATA, exist_ok=True)
    ThreadingHTTPServer(('127.0.0.1', int(sys.argv[1])), Site).serve_forever()
