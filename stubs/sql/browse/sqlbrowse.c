/* Stand-in for the Windows "SQL Server" ODBC driver (SQLSRV32.DLL), for what the program uses of it:
 * SQLBrowseConnect (ANSI) through unixODBC. As on Windows, "DRIVER={SQL Server}" gives the servers
 * (from the "Servers" setting of its [SQL Server] section in odbcinst.ini); with SERVER and a login
 * (UID/PWD, or Trusted_Connection=Yes / SQL_COPT_SS_INTEGRATED_SECURITY for Windows login through
 * GSSAPI, i.e. gss-ntlmssp with $NTLM_USER_FILE and $NTLMUSER) it logs in to that server over TDS
 * and returns its databases. A wrong login or an unknown server gives SQL_ERROR. It does not run
 * statements: SQLConnect, SQLDriverConnect and statement handles fail. */
#include <sql.h>
#include <sqlext.h>
#include <odbcinst.h>
#include <gssapi/gssapi.h>
#include <netdb.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <unistd.h>

#define SQL_COPT_SS_INTEGRATED_SECURITY 1203
#define MAXMSG 512

typedef struct { int type; int integrated; char state[6]; char msg[MAXMSG]; } Handle;

static SQLRETURN fail(Handle *h, const char *state, const char *msg)
{
    snprintf(h->state, sizeof h->state, "%s", state);
    snprintf(h->msg, sizeof h->msg, "[Microsoft][ODBC SQL Server Driver]%s", msg);
    return SQL_ERROR;
}

/* ---------- handles ---------- */
SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out)
{
    (void)in;
    if (type != SQL_HANDLE_ENV && type != SQL_HANDLE_DBC) return SQL_ERROR;
    Handle *h = calloc(1, sizeof *h);
    if (!h) return SQL_ERROR;
    h->type = type;
    *out = h;
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h) { (void)type; free(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLAllocEnv(SQLHENV *out) { return SQLAllocHandle(SQL_HANDLE_ENV, NULL, out); }
SQLRETURN SQL_API SQLAllocConnect(SQLHENV env, SQLHDBC *out) { return SQLAllocHandle(SQL_HANDLE_DBC, env, out); }
SQLRETURN SQL_API SQLFreeEnv(SQLHENV h) { free(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLFreeConnect(SQLHDBC h) { free(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)h; (void)a; (void)v; (void)l; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l)
{
    (void)l;
    if (a == SQL_COPT_SS_INTEGRATED_SECURITY) ((Handle *)h)->integrated = (v != NULL);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLSetConnectOption(SQLHDBC h, SQLUSMALLINT o, SQLULEN v)
{
    return SQLSetConnectAttr(h, o, (SQLPOINTER)v, 0);
}
SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) { (void)h; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLConnect(SQLHDBC h, SQLCHAR *a, SQLSMALLINT b, SQLCHAR *c, SQLSMALLINT d, SQLCHAR *e, SQLSMALLINT f)
{
    (void)a; (void)b; (void)c; (void)d; (void)e; (void)f;
    return fail(h, "IM001", "This stand-in only browses (SQLBrowseConnect).");
}
SQLRETURN SQL_API SQLDriverConnect(SQLHDBC h, SQLHWND w, SQLCHAR *a, SQLSMALLINT b, SQLCHAR *c, SQLSMALLINT d,
                                   SQLSMALLINT *e, SQLUSMALLINT f)
{
    (void)w; (void)a; (void)b; (void)c; (void)d; (void)e; (void)f;
    return fail(h, "IM001", "This stand-in only browses (SQLBrowseConnect).");
}
SQLRETURN SQL_API SQLGetDiagRec(SQLSMALLINT type, SQLHANDLE hh, SQLSMALLINT rec, SQLCHAR *state, SQLINTEGER *native,
                                SQLCHAR *msg, SQLSMALLINT max, SQLSMALLINT *len)
{
    Handle *h = hh;
    (void)type;
    if (!h || rec != 1 || !h->msg[0]) return SQL_NO_DATA;
    if (state) memcpy(state, h->state, 6);
    if (native) *native = 0;
    if (msg && max > 0) snprintf((char *)msg, max, "%s", h->msg);
    if (len) *len = strlen(h->msg);
    h->msg[0] = 0; /* a record is read once */
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLError(SQLHENV env, SQLHDBC dbc, SQLHSTMT st, SQLCHAR *state, SQLINTEGER *native, SQLCHAR *msg,
                           SQLSMALLINT max, SQLSMALLINT *len)
{
    (void)st;
    return SQLGetDiagRec(0, dbc ? dbc : env, 1, state, native, msg, max, len);
}

/* ---------- TDS client ---------- */
typedef struct { unsigned char *p; int n, cap; } Buf;

static void put(Buf *b, const void *d, int n)
{
    if (b->n + n > b->cap) { b->cap = (b->n + n) * 2 + 64; b->p = realloc(b->p, b->cap); }
    memcpy(b->p + b->n, d, n);
    b->n += n;
}
static void put16(Buf *b, int v) { unsigned char x[2] = { v & 255, (v >> 8) & 255 }; put(b, x, 2); }
static void put32(Buf *b, unsigned v) { put16(b, v & 0xFFFF); put16(b, v >> 16); }
static void putucs2(Buf *b, const char *s) { for (; *s; s++) put16(b, (unsigned char)*s); }

static int send_msg(int fd, int type, const Buf *m)
{
    int pos = 0, id = 1;
    do {
        int n = m->n - pos > 4088 ? 4088 : m->n - pos;
        unsigned char h[8] = { type, pos + n >= m->n, (n + 8) >> 8, (n + 8) & 255, 0, 0, id++, 0 };
        if (write(fd, h, 8) != 8 || write(fd, m->p + pos, n) != n) return -1;
        pos += n;
    } while (pos < m->n);
    return 0;
}
static int read_exact(int fd, unsigned char *p, int n)
{
    while (n > 0) { int r = read(fd, p, n); if (r <= 0) return -1; p += r; n -= r; }
    return 0;
}
static int recv_msg(int fd, Buf *m)
{
    unsigned char h[8], d[65536];
    m->n = 0;
    do {
        if (read_exact(fd, h, 8)) return -1;
        int n = h[2] * 256 + h[3] - 8;
        if (n < 0 || read_exact(fd, d, n)) return -1;
        put(m, d, n);
    } while (!(h[1] & 1));
    return 0;
}

/* The reply's tokens: the first ERROR's text, whether LOGINACK came, an SSPI token, and the
 * first column of every row (comma-separated, UTF-16 narrowed to UTF-8) into list. */
typedef struct { char err[256]; int loginack; Buf sspi; char list[2048]; } Reply;

static void utf8(char *out, int max, const unsigned char *u, int chars)
{
    int o = strlen(out);
    for (int i = 0; i < chars && o < max - 4; i++) {
        unsigned c = u[2 * i] | u[2 * i + 1] << 8;
        if (c < 0x80) out[o++] = c;
        else if (c < 0x800) { out[o++] = 0xC0 | c >> 6; out[o++] = 0x80 | (c & 63); }
        else { out[o++] = 0xE0 | c >> 12; out[o++] = 0x80 | ((c >> 6) & 63); out[o++] = 0x80 | (c & 63); }
    }
    out[o] = 0;
}

static int parse(const Buf *m, Reply *r)
{
    const unsigned char *p = m->p, *end = m->p + m->n;
    int cols = 0;
#define U16(x) ((x)[0] | (x)[1] << 8)
    while (p < end) {
        int t = *p++;
        switch (t) {
        case 0xAA: case 0xAB:
            if (t == 0xAA && !r->err[0]) utf8(r->err, sizeof r->err, p + 10, U16(p + 8));
            p += 2 + U16(p); break;
        case 0xAD: r->loginack = 1; p += 2 + U16(p); break;
        case 0xE3: p += 2 + U16(p); break;
        case 0xED: r->sspi.n = 0; put(&r->sspi, p + 2, U16(p)); p += 2 + U16(p); break;
        case 0xFD: case 0xFE: case 0xFF: p += 12; break;
        case 0x79: p += 4; break;
        case 0x81:
            cols = U16(p); p += 2;
            for (int i = 0; i < cols; i++) {
                if (p[6] != 0xE7) return -1; /* only NVARCHAR columns */
                p += 7 + 2 + 5;
                p += 1 + 2 * p[0];
            }
            break;
        case 0xD1:
            for (int i = 0; i < cols; i++) {
                int n = U16(p);
                p += 2;
                if (n == 0xFFFF) continue;
                if (i == 0) {
                    if (r->list[0]) strcat(r->list, ",");
                    utf8(r->list, sizeof r->list, p, n / 2);
                }
                p += n;
            }
            break;
        default: return -1;
        }
    }
    return 0;
}

static int tds_connect(const char *host, const char *port)
{
    struct addrinfo hints = { 0 }, *ai, *a;
    int fd = -1;
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, port, &hints, &ai)) return -1;
    for (a = ai; a; a = a->ai_next) {
        fd = socket(a->ai_family, a->ai_socktype, 0);
        if (fd >= 0 && connect(fd, a->ai_addr, a->ai_addrlen) == 0) break;
        if (fd >= 0) close(fd);
        fd = -1;
    }
    freeaddrinfo(ai);
    return fd;
}

static void gss_step(gss_ctx_id_t *ctx, const char *host, const Buf *in, Buf *out, OM_uint32 *major)
{
    static gss_OID_desc spnego = { 6, "\x2b\x06\x01\x05\x05\x02" };
    char spn[300];
    OM_uint32 minor;
    gss_name_t target;
    snprintf(spn, sizeof spn, "MSSQLSvc@%s", host);
    gss_buffer_desc nb = { strlen(spn), spn }, ib = { in ? in->n : 0, in ? in->p : NULL }, ob = { 0, NULL };
    gss_import_name(&minor, &nb, GSS_C_NT_HOSTBASED_SERVICE, &target);
    *major = gss_init_sec_context(&minor, GSS_C_NO_CREDENTIAL, ctx, target, &spnego, GSS_C_MUTUAL_FLAG | GSS_C_INTEG_FLAG,
                                  0, GSS_C_NO_CHANNEL_BINDINGS, in ? &ib : GSS_C_NO_BUFFER, NULL, &ob, NULL, NULL);
    gss_release_name(&minor, &target);
    out->n = 0;
    if (ob.length) put(out, ob.value, ob.length);
    gss_release_buffer(&minor, &ob);
}

/* Logs in to host (SQL login when uid is set, else Windows login) and lists the databases into
 * r->list. Returns 0, or -1 with r->err set. */
static int list_databases(const char *host, const char *port, const char *uid, const char *pwd, Reply *r)
{
    Buf m = { 0 }, tok = { 0 };
    gss_ctx_id_t ctx = GSS_C_NO_CONTEXT;
    OM_uint32 major = 0, minor;
    int fd = tds_connect(host, port), rc = -1;
    if (fd < 0) { strcpy(r->err, "[DBNETLIB]SQL Server does not exist or access denied."); return -1; }

    /* PRELOGIN: VERSION, ENCRYPTION = NOT_SUP */
    static const unsigned char pre[] = { 0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 0xFF, 9, 0, 0, 0, 0, 0, 2 };
    put(&m, pre, sizeof pre);
    if (send_msg(fd, 0x12, &m) || recv_msg(fd, &m)) goto out;

    if (!uid) {
        gss_step(&ctx, host, NULL, &tok, &major);
        if (GSS_ERROR(major)) { strcpy(r->err, "Cannot generate SSPI context."); goto out; }
    }
    /* LOGIN7 (TDS 7.4): fixed part of 94 bytes, then the strings */
    const char *app = "ODBC browse", *lib = "ODBC";
    int off = 94, n;
    Buf v = { 0 };
    m.n = 0;
    put32(&m, 0); put32(&m, 0x74000004); put32(&m, 4096); put32(&m, 0x07000000); put32(&m, getpid()); put32(&m, 0);
    unsigned char flags[4] = { 0xE0, 0x03 | (uid ? 0 : 0x80), 0, 0 };
    put(&m, flags, 4); put32(&m, 0); put32(&m, 0x0409);
#define FIELD(s) do { n = strlen(s); put16(&m, off); put16(&m, n); off += 2 * n; } while (0)
    FIELD(""); FIELD(uid ? uid : ""); FIELD(pwd && uid ? pwd : ""); FIELD(app); FIELD(host);
    put16(&m, off); put16(&m, 0); FIELD(lib); FIELD(""); FIELD("");
    put(&m, "\0\0\0\0\0\0", 6);
    put16(&m, off); put16(&m, uid ? 0 : tok.n); off += uid ? 0 : tok.n;
    put16(&m, off); put16(&m, 0); put16(&m, off); put16(&m, 0); put32(&m, 0);
    putucs2(&v, uid ? uid : "");
    if (uid && pwd) {
        for (const char *s = pwd; *s; s++) {
            unsigned char c[2] = { (unsigned char)*s, 0 };
            for (int i = 0; i < 2; i++) c[i] = (unsigned char)(((c[i] << 4) | (c[i] >> 4)) ^ 0xA5);
            put(&v, c, 2);
        }
    }
    putucs2(&v, app); putucs2(&v, host); putucs2(&v, lib);
    if (!uid) put(&v, tok.p, tok.n);
    put(&m, v.p, v.n);
    m.p[0] = m.n & 255; m.p[1] = (m.n >> 8) & 255;
    free(v.p);
    if (send_msg(fd, 0x10, &m) || recv_msg(fd, &m) || parse(&m, r)) goto out;
    while (!r->loginack && !r->err[0] && r->sspi.n) { /* Windows login: answer the challenge */
        gss_step(&ctx, host, &r->sspi, &tok, &major);
        r->sspi.n = 0;
        if (GSS_ERROR(major) || !tok.n) { strcpy(r->err, "Cannot generate SSPI context."); goto out; }
        if (send_msg(fd, 0x11, &tok) || recv_msg(fd, &m) || parse(&m, r)) goto out;
    }
    if (!r->loginack) goto out;

    /* SQL batch: ALL_HEADERS (transaction descriptor), then the query */
    m.n = 0;
    put32(&m, 22); put32(&m, 18); put16(&m, 2); put32(&m, 0); put32(&m, 0); put32(&m, 1);
    putucs2(&m, "select name from sys.databases order by name");
    if (send_msg(fd, 0x01, &m) || recv_msg(fd, &m) || parse(&m, r)) goto out;
    rc = r->err[0] ? -1 : 0;
out:
    if (rc && !r->err[0]) strcpy(r->err, "[DBNETLIB]ConnectionRead (recv()).General network error.");
    if (ctx != GSS_C_NO_CONTEXT) gss_delete_sec_context(&minor, &ctx, GSS_C_NO_BUFFER);
    close(fd);
    free(m.p); free(tok.p);
    return rc;
}

/* ---------- SQLBrowseConnect ---------- */
/* Copies the value of key (case-insensitive) from "K=V;K={V};..." into val; 1 when found. */
static int attr(const char *s, const char *key, char *val, int max)
{
    size_t kl = strlen(key);
    while (*s) {
        while (*s == ';' || *s == ' ') s++;
        const char *eq = strchr(s, '=');
        if (!eq) return 0;
        const char *v = eq + 1, *e;
        if (*v == '{') { v++; e = strchr(v, '}'); if (!e) e = v + strlen(v); }
        else { e = strchr(v, ';'); if (!e) e = v + strlen(v); }
        if ((size_t)(eq - s) == kl && !strncasecmp(s, key, kl)) {
            int n = e - v < max - 1 ? e - v : max - 1;
            memcpy(val, v, n); val[n] = 0;
            return 1;
        }
        s = *e == '}' ? e + 1 : e;
    }
    return 0;
}

static SQLRETURN answer(const char *text, SQLCHAR *out, SQLSMALLINT max, SQLSMALLINT *len)
{
    if (out && max > 0) snprintf((char *)out, max, "%s", text);
    if (len) *len = strlen(text);
    return SQL_NEED_DATA;
}

SQLRETURN SQL_API SQLBrowseConnect(SQLHDBC hdbc, SQLCHAR *in, SQLSMALLINT inlen, SQLCHAR *out, SQLSMALLINT max,
                                   SQLSMALLINT *outlen)
{
    Handle *h = hdbc;
    char s[2048], servers[512], server[256], uid[256], pwd[256], tc[16], text[2400], host[256], port[16] = "1433";
    int n = inlen == SQL_NTS ? (int)strlen((char *)in) : inlen;
    if (n >= (int)sizeof s) n = sizeof s - 1;
    memcpy(s, in, n); s[n] = 0;
    h->msg[0] = 0;
    SQLGetPrivateProfileString("SQL Server", "Servers", "localhost", servers, sizeof servers, "odbcinst.ini");

    if (!attr(s, "SERVER", server, sizeof server)) {
        snprintf(text, sizeof text, "SERVER:Server={%s};UID:Login ID=?;PWD:Password=?;*APP:AppName=?;*WSID:WorkStation ID=?",
                 servers);
        return answer(text, out, max, outlen);
    }
    int known = 0; /* only the servers of the setting are reached */
    char list[512], *save, *it;
    snprintf(list, sizeof list, "%s", servers);
    for (it = strtok_r(list, ",", &save); it; it = strtok_r(NULL, ",", &save))
        if (!strcasecmp(it, server)) known = 1;
    if (!known) return fail(h, "08001", "[DBNETLIB]SQL Server does not exist or access denied.");

    int trusted = h->integrated || (attr(s, "Trusted_Connection", tc, sizeof tc) && !strcasecmp(tc, "yes"));
    int hasuid = attr(s, "UID", uid, sizeof uid);
    if (!attr(s, "PWD", pwd, sizeof pwd)) pwd[0] = 0;
    if (!trusted && !hasuid)
        return answer("UID:Login ID=?;PWD:Password=?;*APP:AppName=?;*WSID:WorkStation ID=?", out, max, outlen);

    snprintf(host, sizeof host, "%s", server); /* host[\instance][,port] */
    char *c = strchr(host, ',');
    if (c) { snprintf(port, sizeof port, "%s", c + 1); *c = 0; }
    if ((c = strchr(host, '\\'))) *c = 0;
    Reply r = { 0 };
    int rc = list_databases(host, port, trusted ? NULL : uid, pwd, &r);
    free(r.sspi.p);
    if (rc) return fail(h, r.err[0] == '[' ? "08001" : "28000", r.err);
    snprintf(text, sizeof text,
             "*DATABASE:Database={%s};*LANGUAGE:Language={us_english};*APP:AppName=?;*WSID:WorkStation ID=?", r.list);
    return answer(text, out, max, outlen);
}
