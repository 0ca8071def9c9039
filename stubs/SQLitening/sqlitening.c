/* Stand-in for the SQLitening client (SQLiteningS.Dll and SQLitening.Dll) that PrinoZa declares
   in SQLitening.vb: the calls that the program makes, over Debian's SQLite, written from what
   its callers need. Mono maps both DLL names here (<dllmap> in the program's .config).
   Strings come in as char** (ByRef LPStr) and go out malloc'ed (Mono frees them).
   Every database call is a request that sl_dispatch answers: in this process in local mode,
   or in sqlitening-server (server.c) after slsConnect, so that processes share a database.
   A select brings its whole result back into a numbered set that the row and field calls read.
   An error never ends the program: the call returns non-zero (or "", or no row) and writes it
   to stderr unless E is set (slSetProcessMods) or in the call's mod chars.
   Mod chars: slSetProcessMods takes E/e (errors quiet/reported) and K<key> (the key for field
   encryption). slsBuildBindDat: C compresses (zlib), N encrypts (AES-256 under the key); the
   result is base64 text, after N the text's first character before it, as the program's
   searches find an encrypted field by its first letter (LIKE 'C%') and then decrypt. slsFNX/slsConvertDat: D decrypts, U uncompresses. */
#include <ctype.h>
#include <dirent.h>
#include <netdb.h>
#include <netinet/in.h>
#include <netinet/tcp.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <sys/stat.h>
#include <unistd.h>
#include <limits.h>
#include <sqlite3.h>
#include <openssl/evp.h>
#include <zlib.h>
#include "sqlitening.h"

#define NSETS 100

/* ---- messages: a list of fields, sent as [total][count]([len][bytes])... ---- */

void msg_add(msg *m, const char *s, int len)
{
    if (len == -2) len = s ? (int)strlen(s) : -1;
    if (m->n == m->cap) {
        m->cap = m->cap ? m->cap * 2 : 8;
        m->v = realloc(m->v, m->cap * sizeof *m->v);
        m->len = realloc(m->len, m->cap * sizeof *m->len);
    }
    m->len[m->n] = len;
    m->v[m->n] = NULL;
    if (len >= 0) {
        m->v[m->n] = malloc(len + 1);
        memcpy(m->v[m->n], s, len);
        m->v[m->n][len] = 0;
    }
    m->n++;
}

void msg_free(msg *m)
{
    for (int i = 0; i < m->n; i++) free(m->v[i]);
    free(m->v);
    free(m->len);
    memset(m, 0, sizeof *m);
}

static void put32(unsigned char *p, uint32_t x)
{
    p[0] = x >> 24; p[1] = x >> 16; p[2] = x >> 8; p[3] = x;
}

static uint32_t get32(const unsigned char *p)
{
    return (uint32_t)p[0] << 24 | p[1] << 16 | p[2] << 8 | p[3];
}

int sl_send(int fd, msg *m)
{
    size_t tot = 4, off = 0;
    for (int i = 0; i < m->n; i++) tot += 4 + (m->len[i] > 0 ? m->len[i] : 0);
    unsigned char *b = malloc(tot + 4), *p = b + 8;
    put32(b, tot);
    put32(b + 4, m->n);
    for (int i = 0; i < m->n; i++) {
        put32(p, m->len[i]);
        if (m->len[i] > 0) memcpy(p + 4, m->v[i], m->len[i]);
        p += 4 + (m->len[i] > 0 ? m->len[i] : 0);
    }
    while (off < tot + 4) {
        ssize_t k = send(fd, b + off, tot + 4 - off, MSG_NOSIGNAL);
        if (k <= 0) break;
        off += k;
    }
    free(b);
    return off == tot + 4 ? 0 : -1;
}

static int recv_all(int fd, unsigned char *b, size_t n)
{
    while (n > 0) {
        ssize_t k = recv(fd, b, n, 0);
        if (k <= 0) return -1;
        b += k;
        n -= k;
    }
    return 0;
}

int sl_recv(int fd, msg *m)
{
    unsigned char h[4], *b, *p;
    memset(m, 0, sizeof *m);
    if (recv_all(fd, h, 4)) return -1;
    size_t tot = get32(h);
    if (tot < 4 || !(b = malloc(tot))) return -1;
    if (recv_all(fd, b, tot)) { free(b); return -1; }
    uint32_t n = get32(b);
    p = b + 4;
    for (uint32_t i = 0; i < n && p + 4 <= b + tot; i++) {
        int len = (int32_t)get32(p);
        if (len > b + tot - p - 4) break;
        msg_add(m, (char *)p + 4, len);
        p += 4 + (len > 0 ? len : 0);
    }
    free(b);
    return m->n == (int)n ? 0 : -1;
}

/* ---- the engine: answers one request on this process's database ---- */

static sqlite3 *db;

/* A Windows path as the program writes it: no drive letter, / for \, and a name that differs
   only in case from an existing one takes that one, as on Windows. */
static void fixpath(const char *in, char *out)
{
    char *c, *p, save, parent[PATH_MAX];
    if (isalpha((unsigned char)in[0]) && in[1] == ':') in += 2;
    snprintf(out, PATH_MAX, "%s", in);
    for (p = out; *p; p++) if (*p == '\\') *p = '/';
    for (c = out; *c; c = p) {
        while (*c == '/') c++;
        if (!*c) break;
        for (p = c; *p && *p != '/'; p++) ;
        save = *p;
        *p = 0;
        if (access(out, F_OK)) {
            DIR *d;
            struct dirent *e;
            snprintf(parent, sizeof parent, "%.*s", (int)(c - out), out);
            if ((d = opendir(*parent ? parent : "."))) {
                while ((e = readdir(d)))
                    if (!strcasecmp(e->d_name, c)) { memcpy(c, e->d_name, strlen(c)); break; }
                closedir(d);
            }
        }
        *p = save;
    }
}

static void mkparents(const char *path)
{
    char b[PATH_MAX];
    snprintf(b, sizeof b, "%s", path);
    for (char *p = b + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(b, 0777); *p = '/'; }
}

static void reply(msg *r, int rc, const char *err)
{
    char n[16];
    snprintf(n, sizeof n, "%d", rc);
    msg_add(r, n, -2);
    msg_add(r, err ? err : "", -2);
}

static long long filesize(const char *path)
{
    struct stat st;
    return path && !stat(path, &st) ? st.st_size : 0;
}

static int copydb(const char *dest)
{
    sqlite3 *to;
    sqlite3_backup *b;
    int rc;
    if (!db) return SQLITE_MISUSE;
    mkparents(dest);
    if ((rc = sqlite3_open(dest, &to)) == SQLITE_OK) {
        if ((b = sqlite3_backup_init(to, "main", db, "main"))) {
            sqlite3_backup_step(b, -1);
            sqlite3_backup_finish(b);
        }
        rc = sqlite3_errcode(to);
    }
    sqlite3_close(to);
    return rc;
}

static void status(int n, msg *r)
{
    char b[PATH_MAX + 32], *slash;
    const char *f = db ? sqlite3_db_filename(db, "main") : NULL;
    if (n == 70) { reply(r, 0, NULL); msg_add(r, "2.17", -2); return; }
    if (n != 50 && n != 51 && n != 999) { reply(r, 0, NULL); msg_add(r, "", -2); return; }
    snprintf(b, PATH_MAX, "%s", f ? f : "");
    if ((slash = strrchr(b, '/'))) slash[1] = 0; else *b = 0;
    if (n == 999) {            /* the quick backup beside the database */
        strcat(b, "backup/Database00.bak");
        int rc = copydb(b);
        reply(r, rc, rc ? "backup failed" : NULL);
        msg_add(r, "", -2);
        return;
    }
    if (n == 51) {             /* the files database beside the open one */
        char p[PATH_MAX];
        strcat(b, "Files.Sld");
        fixpath(b, p);
        snprintf(b, sizeof b, "%lld", filesize(f ? p : NULL));
    } else
        snprintf(b, sizeof b, "%lld", filesize(f));
    reply(r, 0, NULL);
    msg_add(r, b, -2);
}

static void select_rows(const char *sql, msg *r)
{
    sqlite3_stmt *st;
    int rc = db ? sqlite3_prepare_v2(db, sql, -1, &st, NULL) : SQLITE_MISUSE;
    if (rc != SQLITE_OK) { reply(r, rc, db ? sqlite3_errmsg(db) : "no database open"); return; }
    int nc = sqlite3_column_count(st);
    char n[16];
    reply(r, 0, NULL);
    snprintf(n, sizeof n, "%d", nc);
    msg_add(r, n, -2);
    for (int i = 0; i < nc; i++) msg_add(r, sqlite3_column_name(st, i), -2);
    while ((rc = sqlite3_step(st)) == SQLITE_ROW)
        for (int i = 0; i < nc; i++) {
            const char *t = (const char *)sqlite3_column_text(st, i);
            msg_add(r, t, t ? sqlite3_column_bytes(st, i) : -1);
        }
    sqlite3_finalize(st);
    if (rc != SQLITE_DONE) { msg_free(r); reply(r, rc, sqlite3_errmsg(db)); }
}

/* Requests: open path mods | close | exe sql | sel sql | tables | copy dest | get name |
   put name data mode(K kill, A append) | status n. Reply: rc, error text, data... */
void sl_dispatch(msg *q, msg *r)
{
    const char *op = q->n ? q->v[0] : "", *a = q->n > 1 && q->v[1] ? q->v[1] : "";
    char path[PATH_MAX];
    int rc;
    if (!strcmp(op, "open")) {
        int create = q->n > 2 && q->v[2] && strchr(q->v[2], 'C');
        if (db) sqlite3_close_v2(db);
        db = NULL;
        fixpath(a, path);
        if (create) mkparents(path);
        rc = sqlite3_open_v2(path, &db, SQLITE_OPEN_READWRITE | (create ? SQLITE_OPEN_CREATE : 0), NULL);
        reply(r, rc, rc ? sqlite3_errmsg(db) : NULL);
        if (rc) { sqlite3_close(db); db = NULL; } else sqlite3_busy_timeout(db, 30000);
    } else if (!strcmp(op, "close")) {
        if (db) sqlite3_close_v2(db);
        db = NULL;
        reply(r, 0, NULL);
    } else if (!strcmp(op, "exe")) {
        rc = db ? sqlite3_exec(db, a, NULL, NULL, NULL) : SQLITE_MISUSE;
        reply(r, rc, rc ? (db ? sqlite3_errmsg(db) : "no database open") : NULL);
        if (rc && db && !sqlite3_get_autocommit(db)) sqlite3_exec(db, "ROLLBACK", NULL, NULL, NULL);
    } else if (!strcmp(op, "sel")) {
        select_rows(a, r);
    } else if (!strcmp(op, "tables")) {
        msg t = {0};
        select_rows("SELECT name FROM sqlite_master WHERE type='table' AND substr(name,1,7)<>'sqlite_'", &t);
        size_t len = 32;
        for (int i = 4; i < t.n; i++) len += t.len[i] + 24;
        char *s = malloc(len), *p = s;
        p += sprintf(p, "Count=%d;;", t.n > 4 ? t.n - 4 : 0);
        for (int i = 4; i < t.n; i++) p += sprintf(p, "Table%d=%s;;", i - 4, t.v[i]);
        reply(r, atoi(t.v[0]), t.v[1]);
        msg_add(r, s, -2);
        free(s);
        msg_free(&t);
    } else if (!strcmp(op, "copy")) {
        fixpath(a, path);
        rc = copydb(path);
        reply(r, rc, rc ? "copy failed" : NULL);
    } else if (!strcmp(op, "get")) {
        FILE *f;
        fixpath(a, path);
        if (!(f = fopen(path, "rb"))) { reply(r, -2, "file not found"); return; }
        long long n = filesize(path);
        char *b = malloc(n + 1);
        n = fread(b, 1, n, f);
        fclose(f);
        reply(r, 0, NULL);
        msg_add(r, b, n);
        free(b);
    } else if (!strcmp(op, "put") && q->n > 3) {
        FILE *f;
        fixpath(a, path);
        mkparents(path);
        if (q->v[3] && strchr(q->v[3], 'K'))
            rc = remove(path);
        else if ((f = fopen(path, q->v[3] && strchr(q->v[3], 'A') ? "ab" : "wb"))) {
            rc = q->len[2] > 0 && fwrite(q->v[2], q->len[2], 1, f) != 1;
            rc |= fclose(f);
        } else
            rc = -2;
        reply(r, rc ? -2 : 0, rc ? "file not written" : NULL);
    } else if (!strcmp(op, "status")) {
        status(atoi(a), r);
    } else
        reply(r, -1, "unknown request");
}

/* ---- the client: the calls that PrinoZa declares ---- */

static int sock = -1;            /* -1 local, a socket after slsConnect, -2 connection lost */
static int quiet, opened, errnum;
static char key[1024];
static struct set { msg m; int ncols, nrows, row; } sets[NSETS];

static const char *S(char **p)
{
    return p && *p ? *p : "";
}

static char *ret(const char *s, int len)
{
    if (!s) s = "", len = 0;
    if (len < 0) len = strlen(s);
    char *c = malloc(len + 1);
    memcpy(c, s, len);
    c[len] = 0;
    return c;
}

static void fail(int rc, const char *text, const char *mods)
{
    errnum = rc;
    if (!quiet && !strchr(mods, 'E')) fprintf(stderr, "SQLitening error %d: %s\n", rc, text);
}

/* Sends the request (freed here) and gives the reply; returns its rc. */
static int rpc(msg *q, msg *r, const char *mods)
{
    memset(r, 0, sizeof *r);
    if (sock == -1)
        sl_dispatch(q, r);
    else if (sock < 0 || sl_send(sock, q) || sl_recv(sock, r) || r->n < 2) {
        if (sock >= 0) close(sock);
        sock = -2;
        opened = 0;
        msg_free(r);
        reply(r, -1, "no connection to the server");
    }
    msg_free(q);
    int rc = atoi(r->v[0]);
    if (rc) fail(rc, r->v[1], mods);
    return rc;
}

static msg Q(const char *op, const char *a, const char *b)
{
    msg q = {0};
    msg_add(&q, op, -2);
    if (a) msg_add(&q, a, -2);
    if (b) msg_add(&q, b, -2);
    return q;
}

static int simple(msg q, const char *mods)
{
    msg r;
    int rc = rpc(&q, &r, mods);
    msg_free(&r);
    return rc;
}

static struct set *getset(int n)
{
    if (n >= 0 && n < NSETS) return &sets[n];
    fail(-3, "set number out of range", "");
    return NULL;
}

/* Field col (0-based) of the set's current row, or NULL. */
static const char *field(int n, int col, int *len)
{
    struct set *s = getset(n);
    if (!s || col < 0 || col >= s->ncols || s->row < 1 || s->row > s->nrows) {
        fail(-4, "no such column or no current row", "");
        return NULL;
    }
    int i = 3 + s->ncols + (s->row - 1) * s->ncols + col;
    *len = s->m.len[i];
    return s->m.v[i];
}

static int column(int n, const char *name)
{
    struct set *s = getset(n);
    for (int i = 0; s && i < s->ncols; i++)
        if (!strcasecmp(s->m.v[3 + i], name)) return i;
    return -1;
}

int slsOpen(char **file, char **mods)
{
    int rc = simple(Q("open", S(file), S(mods)), S(mods));
    opened = !rc;
    return rc;
}

void slClose(void)
{
    simple(Q("close", NULL, NULL), "");
    opened = 0;
}

int slIsOpen(void)
{
    return opened ? -1 : 0;
}

int slsExe(char **sql, char **mods)
{
    return simple(Q("exe", S(sql), NULL), S(mods));
}

int slsSel(char **sql, int set, char **mods)
{
    struct set *s = getset(set);
    if (!s) return -3;
    msg q = Q("sel", S(sql), NULL);
    msg_free(&s->m);
    s->ncols = s->nrows = s->row = 0;
    int rc = rpc(&q, &s->m, S(mods));
    if (!rc && s->m.n > 2) {
        s->ncols = atoi(s->m.v[2]);
        s->nrows = s->ncols ? (s->m.n - 3 - s->ncols) / s->ncols : 0;
    }
    return rc;
}

int slsGetRow(int set, char **mods)
{
    struct set *s = getset(set);
    if (!s || s->row >= s->nrows) return 0;
    s->row++;
    return -1;
}

void slCloseSet(int set)
{
    struct set *s = getset(set);
    if (s) { msg_free(&s->m); s->ncols = s->nrows = s->row = 0; }
}

int slGetColumnCount(int set)
{
    struct set *s = getset(set);
    return s ? s->ncols : 0;
}

char *slGetColumnName(int col, int set)
{
    struct set *s = getset(set);
    return ret(s && col >= 1 && col <= s->ncols ? s->m.v[2 + col] : "", -1);
}

char *slF(int col, int set)
{
    int len = 0;
    const char *v = field(set, col - 1, &len);
    return ret(v, len);
}

char *slFN(char **name, int set)
{
    int len = 0;
    const char *v = field(set, column(set, S(name)), &len);
    return ret(v, len);
}

char *slsGetTableNames(char **database)
{
    msg q = Q("tables", NULL, NULL), r;
    char *s = rpc(&q, &r, "") ? ret("", 0) : ret(r.v[2], r.len[2]);
    msg_free(&r);
    return s;
}

int slsCopyDatabase(char **dest, char **mods, char **database)
{
    return simple(Q("copy", S(dest), NULL), S(mods));
}

char *slGetStatus(int request)
{
    char n[16];
    msg r;
    snprintf(n, sizeof n, "%d", request);
    msg q = Q("status", n, NULL);
    char *s = rpc(&q, &r, "") ? ret(request == 50 || request == 51 ? "0" : "", -1) : ret(r.v[2], r.len[2]);
    msg_free(&r);
    return s;
}

/* Letters before a K set modes (E: errors are returned quietly, e: they are also written to
   stderr); the rest after K is the key. Other letters ("Ln") have nothing to change here. */
void slSetProcessMods(char **mods)
{
    for (const char *p = S(mods); *p; p++) {
        if (*p == 'K') { snprintf(key, sizeof key, "%s", p + 1); return; }
        if (*p == 'E') quiet = 1;
        if (*p == 'e') quiet = 0;
    }
}

void slDisconnect(void)
{
    if (sock >= 0) close(sock);
    sock = -1;
    slClose();
    for (int i = 0; i < NSETS; i++) slCloseSet(i);
}

int slsConnect(char **server, int port, char **mods, char **dataout)
{
    const char *host = S(server);
    struct addrinfo hints = {0}, *ai;
    char p[16];
    int fd = -1, one = 1;
    slDisconnect();
    if (!*host || !strcasecmp(host, "auto")) host = "127.0.0.1";
    snprintf(p, sizeof p, "%d", port > 0 ? port : SL_PORT);
    hints.ai_family = AF_INET;
    hints.ai_socktype = SOCK_STREAM;
    if (!getaddrinfo(host, p, &hints, &ai)) {
        fd = socket(ai->ai_family, ai->ai_socktype, 0);
        if (fd >= 0 && connect(fd, ai->ai_addr, ai->ai_addrlen)) { close(fd); fd = -1; }
        freeaddrinfo(ai);
    }
    if (fd < 0) {                /* calls fail until a connect or disconnect succeeds */
        sock = -2;
        fail(-16, "cannot connect to the server", S(mods));
        return -16;
    }
    setsockopt(fd, IPPROTO_TCP, TCP_NODELAY, &one, sizeof one);
    sock = fd;
    return 0;
}

/* ---- files: a name may carry "|key|-1" after it; -1 appends to the file ---- */

static int readfile(const char *name, char **data, int *len)
{
    char path[PATH_MAX];
    FILE *f;
    fixpath(name, path);
    if (!(f = fopen(path, "rb"))) return -1;
    *len = filesize(path);
    *data = malloc(*len + 1);
    *len = fread(*data, 1, *len, f);
    fclose(f);
    return 0;
}

static int writefile(const char *name, const char *data, int len)
{
    char path[PATH_MAX];
    FILE *f;
    fixpath(name, path);
    if (!(f = fopen(path, "wb"))) return -1;
    int rc = len > 0 && fwrite(data, len, 1, f) != 1;
    return fclose(f) | rc;
}

int slsGetFile(char **name, char **data, char **mods)
{
    char n[PATH_MAX];
    msg r;
    snprintf(n, sizeof n, "%s", S(name));
    n[strcspn(n, "|")] = 0;
    msg q = Q("get", n, NULL);
    int rc = rpc(&q, &r, S(mods));
    if (!rc && strchr(S(mods), 'F')) {
        if (writefile(S(data), r.v[2], r.len[2])) { rc = -2; fail(rc, "file not written", S(mods)); }
    } else if (!rc)
        *data = ret(r.v[2], r.len[2]);
    msg_free(&r);
    return rc;
}

int slsPutFile(char **name, char **data, char **mods)
{
    char n[PATH_MAX], *bar, *content = NULL;
    const char *m = S(mods);
    int len = -1;
    snprintf(n, sizeof n, "%s", S(name));
    bar = strrchr(n, '|');
    const char *mode = strchr(m, 'K') ? "K" : bar && !strcmp(bar, "|-1") ? "A" : "";
    n[strcspn(n, "|")] = 0;
    if (strchr(m, 'F') && *mode != 'K' && readfile(S(data), &content, &len)) {
        fail(-2, "file not found", m);
        return -2;
    }
    msg q = Q("put", n, NULL);
    msg_add(&q, content ? content : S(data), content ? len : -2);
    msg_add(&q, mode, -2);
    free(content);
    return simple(q, m);
}

/* ---- field data: zlib, AES-256 under the key, base64 ---- */

typedef struct { unsigned char *p; int n; } buf;

static buf zip(buf b)
{
    uLongf n = compressBound(b.n);
    buf z = { malloc(n + 4), 0 };
    put32(z.p, b.n);
    compress2(z.p + 4, &n, b.p, b.n, 9);
    z.n = n + 4;
    free(b.p);
    return z;
}

/* Data that is not zlib output is left as it is. */
static buf unzip(buf b)
{
    if (b.n < 4) return b;
    uLongf n = get32(b.p);
    buf u = { malloc(n + 1), n };
    if (n > 1u << 30 || uncompress(u.p, &n, b.p + 4, b.n - 4) != Z_OK || n != (uLongf)u.n) {
        free(u.p);
        return b;
    }
    free(b.p);
    return u;
}

/* Encrypts (enc 1) or decrypts (enc 0) b; the same key always gives the same text, and a check
   sum inside lets a wrong key fail (p NULL) instead of giving back other data. */
static buf aes(buf b, int enc)
{
    unsigned char k[32], iv[32];
    unsigned int l;
    int a = 0, c = 0, ok;
    buf o = { malloc(b.n + 40), 0 }, in = b;
    EVP_Digest(key, strlen(key), k, &l, EVP_sha256(), NULL);
    EVP_Digest(k, 32, iv, &l, EVP_sha256(), NULL);
    if (enc) {
        in.p = malloc(b.n + 4);
        put32(in.p, crc32(0, b.p, b.n));
        memcpy(in.p + 4, b.p, b.n);
        in.n = b.n + 4;
    }
    EVP_CIPHER_CTX *x = EVP_CIPHER_CTX_new();
    ok = EVP_CipherInit_ex(x, EVP_aes_256_cbc(), NULL, k, iv, enc) &&
         EVP_CipherUpdate(x, o.p, &a, in.p, in.n) && EVP_CipherFinal_ex(x, o.p + a, &c);
    EVP_CIPHER_CTX_free(x);
    o.n = a + c;
    if (enc) free(in.p);
    free(b.p);
    if (!enc && ok && o.n >= 4 && get32(o.p) == crc32(0, o.p + 4, o.n - 4)) {
        memmove(o.p, o.p + 4, o.n -= 4);
        return o;
    }
    if (!enc) { free(o.p); o.p = NULL; }
    return o;
}

static int first(const char *s)   /* bytes of the first (UTF-8) character of s */
{
    int n = *s ? 1 : 0;
    while (n && (s[n] & 0xC0) == 0x80) n++;
    return n;
}

static char *encode(const char *s, const char *mods)
{
    buf b = { (unsigned char *)ret(s, -1), strlen(s) };
    int n = strchr(mods, 'N') ? (*s ? first(s) : 1) : 0;
    if (strchr(mods, 'C')) b = zip(b);
    if (strchr(mods, 'N')) b = aes(b, 1);
    char *t = malloc(4 * (b.n / 3) + 8 + n);
    memcpy(t, *s ? s : "_", n);
    EVP_EncodeBlock((unsigned char *)t + n, b.p, b.n);
    free(b.p);
    return t;
}

/* The value as stored, or with D/U the bytes that encode made it from (NULL when they can't
   be had, e.g. under a wrong key). */
static buf decode(const char *s, int len, const char *mods)
{
    buf b = { (unsigned char *)ret(s, len), len < 0 ? 0 : len };
    if (!s || !strpbrk(mods, "DU")) return b;
    if (strchr(mods, 'D') && b.n > 0) {   /* the first character that encode put before it */
        int f = first(s);
        s += f;
        b.n -= f;
    }
    int pad = b.n > 0 && s[b.n - 1] == '=' ? (b.n > 1 && s[b.n - 2] == '=' ? 2 : 1) : 0;
    int n = b.n ? EVP_DecodeBlock(b.p, (unsigned char *)s, b.n) : 0;
    if (n < 0) { free(b.p); b.p = NULL; return b; }
    b.n = n - pad;
    if (strchr(mods, 'D') && !(b = aes(b, 0)).p) return b;
    if (strchr(mods, 'U')) b = unzip(b);
    return b;
}

static char *decoded(buf b)
{
    char *s = ret(b.p ? (char *)b.p : "", b.p ? b.n : 0);
    free(b.p);
    return s;
}

char *slsBuildBindDat(char **data, char **mods)
{
    return encode(S(data), S(mods));
}

char *slsConvertDat(char **data, char **mods)
{
    return decoded(decode(S(data), strlen(S(data)), S(mods)));
}

/* A name "[FILEPATH]path|column" writes the column's data to the file path instead. */
char *slsFNX(char **name, char **mods, int set)
{
    char n[PATH_MAX], *path = NULL, *col = n, *bar;
    int len = 0;
    snprintf(n, sizeof n, "%s", S(name));
    if (!strncmp(n, "[FILEPATH]", 10) && (bar = strrchr(n, '|'))) {
        *bar = 0;
        path = n + 10;
        col = bar + 1;
    }
    const char *v = field(set, column(set, col), &len);
    buf b = decode(v, v ? len : -1, S(mods));
    if (!path) return decoded(b);
    if (writefile(path, b.p ? (char *)b.p : "", b.p ? b.n : 0)) fail(-2, "file not written", S(mods));
    free(b.p);
    return ret("", 0);
}

char *slsBuildInsertOrUpdate(char **table, char **values, char **columns, char **where)
{
    const char *t = S(table), *v = S(values), *c = S(columns), *w = S(where);
    char *s = malloc(strlen(t) + strlen(v) + strlen(c) + strlen(w) + 48);
    if (*w)
        sprintf(s, "UPDATE %s SET (%s) = (%s) WHERE %s", t, c, v, w);
    else if (*c)
        sprintf(s, "INSERT INTO %s (%s) VALUES (%s)", t, c, v);
    else
        sprintf(s, "INSERT INTO %s VALUES (%s)", t, v);
    return s;
}
