/* Stands in for the ODBC Setup library (ConfigDSN) of the drivers the program names, called by
   unixODBC's SQLConfigDataSource: writes/removes the user DSN in the ODBC ini files and mirrors it
   into Mono's HKCU registry files (SOFTWARE\ODBC\ODBC.INI\...) that the program reads. */
#include <odbcinst.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <ctype.h>
#include <unistd.h>
#include <sys/stat.h>

#define TRUE 1
#define FALSE 0

/* Mono keeps HKCU in $HOME/.mono/registry/CurrentUser/<lower-cased key path>/values.xml */
static void keydir(char *out, size_t n, const char *key)
{
    const char *home = getenv("HOME");
    char k[1024]; size_t i;
    for (i = 0; key[i] && i < sizeof k - 1; i++) k[i] = tolower((unsigned char)key[i]);
    k[i] = 0;
    snprintf(out, n, "%s/.mono/registry/CurrentUser/software/odbc/odbc.ini/%s", home ? home : ".", k);
}

static void xesc(FILE *f, const char *s)
{
    for (; *s; s++)
        switch (*s) {
        case '&': fputs("&amp;", f); break;   case '<': fputs("&lt;", f); break;
        case '>': fputs("&gt;", f); break;    case '"': fputs("&quot;", f); break;
        case '\'': fputs("&apos;", f); break; default: fputc(*s, f);
        }
}

/* Rewrites key's values.xml: keeps the other values, sets name=val (val NULL removes it). */
static void regset(const char *key, const char *name, const char *val)
{
    char dir[2048], path[2100], *old = NULL, *p, *q, esc[1024];
    FILE *f; long n = 0;
    keydir(dir, sizeof dir, key);
    snprintf(path, sizeof path, "%s/values.xml", dir);
    if ((f = fopen(path, "rb"))) {
        fseek(f, 0, SEEK_END); n = ftell(f); rewind(f);
        old = calloc(1, n + 1); n = fread(old, 1, n, f); fclose(f);
    }
    for (p = strchr(dir + 1, '/'); p; p = strchr(p + 1, '/')) { *p = 0; mkdir(dir, 0755); *p = '/'; }
    mkdir(dir, 0755);
    if (!(f = fopen(path, "w"))) { free(old); return; }
    { FILE *m = fmemopen(esc, sizeof esc, "w"); xesc(m, name); fputc(0, m); fclose(m); }
    fputs("<values>\n", f);
    for (p = old; p && (p = strstr(p, "<value name=\"")) && (q = strstr(p, "</value>")); p = q + 8) {
        size_t l = strlen(esc);
        if (!(strncmp(p + 13, esc, l) == 0 && p[13 + l] == '"'))
            fprintf(f, "%.*s\n", (int)(q + 8 - p), p);
    }
    if (val) {
        fputs("<value name=\"", f); xesc(f, name);
        fputs("\"\ntype=\"string\">", f); xesc(f, val); fputs("</value>\n", f);
    }
    fputs("</values>\n", f);
    fclose(f); free(old);
}

static void regdrop(const char *dsn)
{
    char dir[2048], path[2100];
    keydir(dir, sizeof dir, dsn);
    snprintf(path, sizeof path, "%s/values.xml", dir);
    unlink(path); rmdir(dir);
    regset("ODBC Data Sources", dsn, NULL);
}

BOOL ConfigDSN(HWND hwnd, WORD req, LPCSTR driver, LPCSTR attrs)
{
    char dsn[256] = "", lib[1024] = "", probe[8];
    const char *a;
    for (a = attrs; a && *a; a += strlen(a) + 1)
        if (strncasecmp(a, "DSN=", 4) == 0) snprintf(dsn, sizeof dsn, "%s", a + 4);
    if (!*dsn) return FALSE;                       /* no dialog to ask for a name */
    if (req == ODBC_REMOVE_DSN || req == ODBC_REMOVE_SYS_DSN) {
        regdrop(dsn);
        return SQLRemoveDSNFromIni(dsn);
    }
    if (req == ODBC_CONFIG_DSN || req == ODBC_CONFIG_SYS_DSN) {
        if (SQLGetPrivateProfileString(dsn, "Driver", "", probe, sizeof probe, "odbc.ini") <= 0)
            return FALSE;                          /* configure needs an existing DSN */
    } else {                                       /* add replaces a DSN of the same name */
        if (!SQLWriteDSNToIni(dsn, driver)) return FALSE;
        regdrop(dsn);
        SQLGetPrivateProfileString(driver, "Driver", "", lib, sizeof lib, "odbcinst.ini");
        regset(dsn, "Driver", lib);
    }
    for (a = attrs; *a; a += strlen(a) + 1) {
        char k[256]; const char *eq = strchr(a, '=');
        if (!eq || eq == a || strncasecmp(a, "DSN=", 4) == 0) continue;   /* "Database<path>" */
        snprintf(k, sizeof k, "%.*s", (int)(eq - a), a);
        SQLWritePrivateProfileString(dsn, k, eq + 1, "odbc.ini");
        regset(dsn, k, eq + 1);
    }
    regset("ODBC Data Sources", dsn, driver);
    return TRUE;
}
