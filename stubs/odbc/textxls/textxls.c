/* Stands in for the Windows ODBC drivers "Microsoft Visual FoxPro Driver" and "Exa Development
   Driver (*.xhs)": DBQ or SourceDB (from the connection string or the DSN) names a folder, whose
   tables are its *.ini text files (CSV, first line = column names, table = file name), or an .xls
   workbook read with libfreexl, whose tables are its sheets (first row = column names).
   Answers `select * from [Table]` and SQLTables; every column is text. ANSI entry points only:
   unixODBC maps the W calls onto them. */
#define _GNU_SOURCE
#include <unistd.h>
#include <sql.h>
#include <sqlext.h>
#include <odbcinst.h>
#include <freexl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <dirent.h>
#include <sys/stat.h>
#include <iconv.h>

typedef struct H {
    SQLSMALLINT type;
    struct H *dbc;                 /* a statement's connection */
    char state[6], msg[512];       /* last error */
    char path[1024];               /* connection: folder or workbook */
    int ncol, nrow, row, gcol;     /* statement: result, current row, column being read */
    size_t goff;                   /* bytes of gcol already returned by SQLGetData */
    char **cell;                   /* (nrow + 1) * ncol strings, row 0 = column names; NULL = SQL NULL */
} H;

static SQLRETURN fail(H *h, const char *state, const char *msg, const char *arg)
{
    snprintf(h->state, sizeof h->state, "%s", state);
    snprintf(h->msg, sizeof h->msg, msg, arg);
    return SQL_ERROR;
}

static void clear(H *s)
{
    int i;
    for (i = 0; s->cell && i < (s->nrow + 1) * s->ncol; i++) free(s->cell[i]);
    free(s->cell); s->cell = NULL; s->ncol = s->nrow = 0; s->row = 0; s->gcol = 0;
}

static void add(H *s, int *cap, int *n, const char *v)
{
    if (*n == *cap) s->cell = realloc(s->cell, sizeof(char *) * (*cap = *cap ? *cap * 2 : 64));
    s->cell[(*n)++] = v ? strdup(v) : NULL;
}

/* Ends the result built with add(): n cells of ncol columns. */
static void done(H *s, int n) { s->nrow = s->ncol ? n / s->ncol - 1 : 0; s->row = 0; s->goff = 0; }

static int isini(const char *f)
{
    size_t l = strlen(f);
    return l > 4 && strcasecmp(f + l - 4, ".ini") == 0;
}

static SQLRETURN load_csv(H *s, const char *file)
{
    FILE *f = fopen(file, "r");
    char *line = NULL, *p, *field; size_t cap = 0; int ccap = 0, n = 0, first = 1;
    if (!f) return fail(s, "42S02", "Table not found: %s", file);
    field = malloc(65536);
    while (getline(&line, &cap, f) > 0) {
        int cols = 0;
        line[strcspn(line, "\r\n")] = 0;
        if (!*line && !first) continue;
        for (p = line;; p++) {                 /* one field; "..." may hold commas and "" */
            char *o = field; int q = 0;
            for (; *p && (q || *p != ','); p++) {
                if (*p == '"' && q && p[1] == '"') *o++ = *p++;
                else if (*p == '"') q = !q;
                else if (o - field < 65535) *o++ = *p;
            }
            *o = 0;
            if (first || cols < s->ncol) add(s, &ccap, &n, field);
            cols++;
            if (!*p) break;
        }
        if (first) s->ncol = cols, first = 0;
        for (; cols < s->ncol; cols++) add(s, &ccap, &n, "");
    }
    free(line); free(field); fclose(f);
    done(s, n);
    return SQL_SUCCESS;
}

static void cell_text(const void *x, unsigned r, unsigned short c, char *buf, size_t n)
{
    FreeXL_CellValue v;
    *buf = 0;
    if (freexl_get_cell_value(x, r, c, &v) != FREEXL_OK) return;
    switch (v.type) {
    case FREEXL_CELL_INT: snprintf(buf, n, "%d", v.value.int_value); break;
    case FREEXL_CELL_DOUBLE: snprintf(buf, n, "%.15g", v.value.double_value); break;
    case FREEXL_CELL_NULL: break;
    default: snprintf(buf, n, "%s", v.value.text_value ? v.value.text_value : "");
    }
}

/* Loads sheet `name` of the workbook, or lists the sheets when name is NULL. */
static SQLRETURN load_xls(H *s, const char *book, const char *name)
{
    const void *x; unsigned int sheets = 0, rows, r; unsigned short cols, c, i;
    const char *sn; char buf[4096]; int cap = 0, n = 0;
    if (freexl_open(book, &x) != FREEXL_OK) return fail(s, "HY000", "Cannot read workbook %s", book);
    freexl_get_info(x, FREEXL_BIFF_SHEET_COUNT, &sheets);
    if (!name) {
        const char *hd[] = {"TABLE_CAT", "TABLE_SCHEM", "TABLE_NAME", "TABLE_TYPE", "REMARKS"};
        for (s->ncol = 5, i = 0; i < 5; i++) add(s, &cap, &n, hd[i]);
        for (i = 0; i < sheets; i++)
            if (freexl_get_worksheet_name(x, i, &sn) == FREEXL_OK) {
                add(s, &cap, &n, NULL); add(s, &cap, &n, NULL); add(s, &cap, &n, sn);
                add(s, &cap, &n, "TABLE"); add(s, &cap, &n, NULL);
            }
        freexl_close(x); done(s, n);
        return SQL_SUCCESS;
    }
    for (i = 0; i < sheets; i++)
        if (freexl_get_worksheet_name(x, i, &sn) == FREEXL_OK && strcasecmp(sn, name) == 0) break;
    if (i == sheets || freexl_select_active_worksheet(x, i) != FREEXL_OK ||
        freexl_worksheet_dimensions(x, &rows, &cols) != FREEXL_OK) {
        freexl_close(x);
        return fail(s, "42S02", "Table not found: %s", name);
    }
    s->ncol = cols;
    for (r = 0; r < rows; r++)
        for (c = 0; c < cols; c++) { cell_text(x, r, c, buf, sizeof buf); add(s, &cap, &n, buf); }
    freexl_close(x); done(s, n);
    return SQL_SUCCESS;
}

static int isdir(const char *p) { struct stat st; return stat(p, &st) == 0 && S_ISDIR(st.st_mode); }

/* ---- handles ---- */
SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out)
{
    H *h = calloc(1, sizeof(H));
    h->type = type;
    if (type == SQL_HANDLE_STMT) h->dbc = in;
    *out = h;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT s, SQLUSMALLINT opt)
{
    if (opt == SQL_CLOSE || opt == SQL_DROP) clear(s);
    if (opt == SQL_DROP) free(s);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h)
{
    if (type == SQL_HANDLE_STMT) return SQLFreeStmt(h, SQL_DROP);
    free(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLCloseCursor(SQLHSTMT s) { clear(s); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLMoreResults(SQLHSTMT s) { return SQL_NO_DATA; }
SQLRETURN SQL_API SQLRowCount(SQLHSTMT s, SQLLEN *n) { if (n) *n = -1; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT s, SQLSMALLINT *n) { *n = ((H *)s)->ncol; return SQL_SUCCESS; }

SQLRETURN SQL_API SQLError(SQLHENV he, SQLHDBC hd, SQLHSTMT hs, SQLCHAR *state, SQLINTEGER *native,
                           SQLCHAR *msg, SQLSMALLINT max, SQLSMALLINT *len)
{
    H *h = hs ? hs : hd ? hd : he;
    if (!h || !h->msg[0]) return SQL_NO_DATA;
    if (state) strcpy((char *)state, h->state);
    if (native) *native = 0;
    if (msg && max > 0) snprintf((char *)msg, max, "%s", h->msg);
    if (len) *len = strlen(h->msg);
    h->msg[0] = 0;                             /* each error is reported once */
    return SQL_SUCCESS;
}

static SQLRETURN str_out(const char *v, SQLPOINTER buf, SQLLEN max, void *len, int lensize)
{
    size_t l = strlen(v);
    if (buf && max > 0) snprintf(buf, max, "%s", v);
    if (len) { if (lensize == 2) *(SQLSMALLINT *)len = l; else *(SQLINTEGER *)len = l; }
    return buf && max > 0 && (SQLLEN)l >= max ? SQL_SUCCESS_WITH_INFO : SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetInfo(SQLHDBC h, SQLUSMALLINT what, SQLPOINTER v, SQLSMALLINT max, SQLSMALLINT *len)
{
    switch (what) {
    case SQL_DRIVER_ODBC_VER: return str_out("03.00", v, max, len, 2);
    case SQL_DRIVER_NAME: return str_out("libtextxls.so", v, max, len, 2);
    case SQL_DRIVER_VER: case SQL_DBMS_VER: return str_out("01.00.0000", v, max, len, 2);
    case SQL_DBMS_NAME: return str_out("TEXTXLS", v, max, len, 2);
    case SQL_IDENTIFIER_QUOTE_CHAR: return str_out("\"", v, max, len, 2);
    case SQL_CATALOG_NAME_SEPARATOR: return str_out(".", v, max, len, 2);
    }
    if (v) memset(v, 0, max > 0 && max < 4 ? max : 4);   /* numbers 0, strings "" */
    if (len) *len = 0;
    return SQL_SUCCESS;
}

/* ---- connect ---- */
static int param(const char *conn, const char *key, char *out, size_t n)
{
    const char *p = conn; size_t k = strlen(key);
    for (; p && *p; p = strchr(p, ';') ? strchr(p, ';') + 1 : NULL) {
        while (*p == ' ') p++;
        if (strncasecmp(p, key, k) == 0 && p[k] == '=') {
            snprintf(out, n, "%.*s", (int)strcspn(p + k + 1, ";"), p + k + 1);
            return 1;
        }
    }
    return 0;
}

SQLRETURN SQL_API SQLDriverConnect(SQLHDBC hd, SQLHWND w, SQLCHAR *in, SQLSMALLINT inlen, SQLCHAR *out,
                                   SQLSMALLINT outmax, SQLSMALLINT *outlen, SQLUSMALLINT compl)
{
    H *h = hd; char conn[2048], dsn[256];
    snprintf(conn, sizeof conn, "%.*s", inlen == SQL_NTS ? (int)strlen((char *)in) : inlen, (char *)in);
    h->msg[0] = 0; h->path[0] = 0;
    if (!param(conn, "DBQ", h->path, sizeof h->path) && !param(conn, "SourceDB", h->path, sizeof h->path)
        && param(conn, "DSN", dsn, sizeof dsn)
        && SQLGetPrivateProfileString(dsn, "DBQ", "", h->path, sizeof h->path, "odbc.ini") <= 0)
        SQLGetPrivateProfileString(dsn, "SourceDB", "", h->path, sizeof h->path, "odbc.ini");
    if (!h->path[0]) return fail(h, "HY000", "No DBQ or SourceDB in '%s'", conn);
    if (access(h->path, R_OK) != 0) return fail(h, "HY000", "Cannot open %s", h->path);
    str_out(conn, out, outmax, outlen, 2);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLConnect(SQLHDBC hd, SQLCHAR *dsn, SQLSMALLINT dl, SQLCHAR *u, SQLSMALLINT ul,
                             SQLCHAR *p, SQLSMALLINT pl)
{
    char conn[300];
    snprintf(conn, sizeof conn, "DSN=%.*s", dl == SQL_NTS ? (int)strlen((char *)dsn) : dl, (char *)dsn);
    return SQLDriverConnect(hd, NULL, (SQLCHAR *)conn, SQL_NTS, NULL, 0, NULL, 0);
}

/* ---- statements ---- */
SQLRETURN SQL_API SQLExecDirect(SQLHSTMT hs, SQLCHAR *sql, SQLINTEGER len)
{
    H *s = hs; char q[2048], name[1024], *p, *o = name, file[2100];
    snprintf(q, sizeof q, "%.*s", len == SQL_NTS ? (int)strlen((char *)sql) : (int)len, (char *)sql);
    clear(s); s->msg[0] = 0;
    if (!(p = strcasestr(q, " from "))) return fail(s, "42000", "Only 'select * from [Table]' is understood: %s", q);
    for (p += 6; *p == ' '; p++);
    if (*p == '[') {
        for (p++; *p && !(*p == ']' && p[1] != ']') && o < name + sizeof name - 1; p++) {
            if (*p == ']') p++;                /* "]]" stands for "]" */
            *o++ = *p;
        }
    } else
        while (*p && !strchr(" ;", *p) && o < name + sizeof name - 1) *o++ = *p++;
    *o = 0;
    if (!isdir(s->dbc->path)) return load_xls(s, s->dbc->path, name);
    if (name[0] == '/') return load_csv(s, name);   /* a table named by its full path */
    snprintf(file, sizeof file, "%s/%s", s->dbc->path, name);
    return load_csv(s, file);
}

SQLRETURN SQL_API SQLTables(SQLHSTMT hs, SQLCHAR *c, SQLSMALLINT cl, SQLCHAR *sc, SQLSMALLINT sl,
                            SQLCHAR *t, SQLSMALLINT tl, SQLCHAR *ty, SQLSMALLINT tyl)
{
    H *s = hs; DIR *d; struct dirent *e; int cap = 0, n = 0, i;
    const char *hd[] = {"TABLE_CAT", "TABLE_SCHEM", "TABLE_NAME", "TABLE_TYPE", "REMARKS"};
    clear(s); s->msg[0] = 0;
    if (!isdir(s->dbc->path)) return load_xls(s, s->dbc->path, NULL);
    if (!(d = opendir(s->dbc->path))) return fail(s, "HY000", "Cannot open %s", s->dbc->path);
    for (s->ncol = 5, i = 0; i < 5; i++) add(s, &cap, &n, hd[i]);
    while ((e = readdir(d)))
        if (isini(e->d_name)) {
            add(s, &cap, &n, NULL); add(s, &cap, &n, NULL); add(s, &cap, &n, e->d_name);
            add(s, &cap, &n, "TABLE"); add(s, &cap, &n, NULL);
        }
    closedir(d); done(s, n);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT hs)
{
    H *s = hs;
    if (s->row >= s->nrow) return SQL_NO_DATA;
    s->row++; s->gcol = 0; s->goff = 0;
    return SQL_SUCCESS;
}

/* Text goes out as UTF-8 (SQL_C_CHAR) or UTF-16 (SQL_C_WCHAR), in pieces if the buffer is short. */
SQLRETURN SQL_API SQLGetData(SQLHSTMT hs, SQLUSMALLINT col, SQLSMALLINT ctype, SQLPOINTER buf,
                             SQLLEN max, SQLLEN *len)
{
    H *s = hs; char *v, *w = NULL; size_t l, part, z = ctype == SQL_C_WCHAR ? 2 : 1;
    if (col < 1 || col > s->ncol || s->row < 1) return fail(s, "07009", "Invalid column %s", "");
    v = s->cell[s->row * s->ncol + col - 1];
    if (col != s->gcol) s->gcol = col, s->goff = 0;
    if (!v) { if (len) *len = SQL_NULL_DATA; return SQL_SUCCESS; }
    l = strlen(v);
    if (z == 2) {                              /* UTF-8 -> UTF-16LE */
        iconv_t cd = iconv_open("UTF-16LE", "UTF-8");
        size_t il = l, ol = l * 4 + 4; char *o;
        o = w = malloc(ol);
        iconv(cd, &v, &il, &o, &ol); iconv_close(cd);
        v = w; l = o - w;
    }
    if (s->goff && s->goff >= l) { free(w); return SQL_NO_DATA; }
    if (len) *len = l - s->goff;
    if (!buf || max < (SQLLEN)z) { free(w); return SQL_SUCCESS_WITH_INFO; }
    part = l - s->goff < (size_t)max - z ? l - s->goff : ((size_t)max - z) / z * z;
    memcpy(buf, v + s->goff, part); memset((char *)buf + part, 0, z);
    s->goff += part; free(w);
    if (s->goff < l) { strcpy(s->state, "01004"); strcpy(s->msg, "String data, right truncated"); return SQL_SUCCESS_WITH_INFO; }
    if (!l) s->goff = 1;                       /* a second call on "" gets SQL_NO_DATA */
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLDescribeCol(SQLHSTMT hs, SQLUSMALLINT col, SQLCHAR *name, SQLSMALLINT max,
                                 SQLSMALLINT *len, SQLSMALLINT *type, SQLULEN *size, SQLSMALLINT *dec,
                                 SQLSMALLINT *nul)
{
    H *s = hs;
    if (col < 1 || col > s->ncol) return fail(s, "07009", "Invalid column %s", "");
    if (type) *type = SQL_VARCHAR;
    if (size) *size = 255;
    if (dec) *dec = 0;
    if (nul) *nul = SQL_NULLABLE;
    return str_out(s->cell[col - 1] ? s->cell[col - 1] : "", name, max, len, 2);
}

SQLRETURN SQL_API SQLColAttribute(SQLHSTMT hs, SQLUSMALLINT col, SQLUSMALLINT f, SQLPOINTER buf,
                                  SQLSMALLINT max, SQLSMALLINT *len, SQLLEN *num)
{
    H *s = hs; SQLLEN n = 0;
    if (f == SQL_DESC_COUNT || f == SQL_COLUMN_COUNT) n = s->ncol;
    else if (col < 1 || col > s->ncol) return fail(s, "07009", "Invalid column %s", "");
    switch (f) {
    case SQL_COLUMN_NAME: case SQL_DESC_NAME: case SQL_DESC_LABEL: case SQL_DESC_BASE_COLUMN_NAME:
        return str_out(s->cell[col - 1] ? s->cell[col - 1] : "", buf, max, len, 2);
    case SQL_DESC_TYPE_NAME: return str_out("VARCHAR", buf, max, len, 2);
    case SQL_DESC_TYPE: case SQL_DESC_CONCISE_TYPE: n = SQL_VARCHAR; break;
    case SQL_COLUMN_LENGTH: case SQL_DESC_LENGTH: case SQL_COLUMN_PRECISION: case SQL_DESC_PRECISION:
    case SQL_DESC_OCTET_LENGTH: case SQL_DESC_DISPLAY_SIZE: n = 255; break;
    case SQL_COLUMN_NULLABLE: case SQL_DESC_NULLABLE: n = SQL_NULLABLE; break;
    case SQL_DESC_UNSIGNED: n = SQL_TRUE; break;
    case SQL_DESC_SEARCHABLE: n = SQL_PRED_SEARCHABLE; break;
    }
    if (num) *num = n;
    return str_out("", buf, max, len, 2);
}
