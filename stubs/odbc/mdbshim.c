/* Stands in for the Windows "Microsoft Access Driver (*.mdb)": a thin layer over Debian's mdbtools
   ODBC driver (libmdbodbc, linked below it; every other call goes straight to it). It fills the
   column-name lengths mdbtools leaves unset, hands mdbtools the DBQ of a DSN connection and lists
   SQLMoreResults among its functions. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <string.h>
#include <stdio.h>
#include <sql.h>
#include <sqlext.h>
#include <odbcinst.h>

SQLRETURN SQL_API SQLColAttributes(SQLHSTMT h, SQLUSMALLINT col, SQLUSMALLINT f, SQLPOINTER s,
                                   SQLSMALLINT max, SQLSMALLINT *len, SQLLEN *num)
{
    SQLRETURN (*real)(SQLHSTMT, SQLUSMALLINT, SQLUSMALLINT, SQLPOINTER, SQLSMALLINT, SQLSMALLINT *,
                      SQLLEN *) = dlsym(RTLD_NEXT, "SQLColAttributes");
    SQLRETURN r = real(h, col, f, s, max, len, num);
    if (SQL_SUCCEEDED(r) && s && len && (f == SQL_COLUMN_NAME || f == SQL_DESC_NAME || f == SQL_COLUMN_LABEL))
        *len = strlen(s);
    return r;
}

/* mdbtools reads a DSN's file from "Database"; the DSNs here keep it under DBQ. */
SQLRETURN SQL_API SQLDriverConnect(SQLHDBC h, SQLHWND w, SQLCHAR *in, SQLSMALLINT inlen, SQLCHAR *out,
                                   SQLSMALLINT outmax, SQLSMALLINT *outlen, SQLUSMALLINT done)
{
    SQLRETURN (*real)(SQLHDBC, SQLHWND, SQLCHAR *, SQLSMALLINT, SQLCHAR *, SQLSMALLINT, SQLSMALLINT *,
                      SQLUSMALLINT) = dlsym(RTLD_NEXT, "SQLDriverConnect");
    char conn[2048], dsn[256], path[1024], *p;
    snprintf(conn, sizeof conn, "%.*s", inlen == SQL_NTS ? (int)strlen((char *)in) : inlen, (char *)in);
    p = strcasestr(conn, "DSN=");
    if (p && (p == conn || p[-1] == ';') && !strcasestr(conn, "DBQ=")) {
        sscanf(p + 4, "%255[^;]", dsn);
        if (SQLGetPrivateProfileString(dsn, "DBQ", "", path, sizeof path, "odbc.ini") > 0)
            snprintf(conn, sizeof conn, "DBQ=%s", path);
    }
    return real(h, w, (SQLCHAR *)conn, SQL_NTS, out, outmax, outlen, done);
}

/* mdbtools' SQLMoreResults answers SQL_NO_DATA (one result set per statement), but its function
   list leaves it out, so the driver manager refuses the call with IM001 (e.g. when a reader with
   unread rows is closed). The list here names it. */
SQLRETURN SQL_API SQLGetFunctions(SQLHDBC h, SQLUSMALLINT id, SQLUSMALLINT *supported)
{
    SQLRETURN (*real)(SQLHDBC, SQLUSMALLINT, SQLUSMALLINT *) = dlsym(RTLD_NEXT, "SQLGetFunctions");
    SQLRETURN r = real(h, id, supported);
    if (SQL_SUCCEEDED(r) && supported) {
        if (id == SQL_API_ODBC3_ALL_FUNCTIONS)
            supported[SQL_API_SQLMORERESULTS >> 4] |= 1 << (SQL_API_SQLMORERESULTS & 0xF);
        else if (id == SQL_API_ALL_FUNCTIONS)
            supported[SQL_API_SQLMORERESULTS] = SQL_TRUE;
        else if (id == SQL_API_SQLMORERESULTS)
            *supported = SQL_TRUE;
    }
    return r;
}
