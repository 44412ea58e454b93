/*
 * Stand-in for the Microsoft Access ODBC driver ("Microsoft Access Driver (*.mdb)"), which this
 * machine lacks. It hands every ODBC call on to Debian's SQLite ODBC driver (libsqlite3odbc.so,
 * package libsqliteodbc) and does only what that driver lacks of the Access driver:
 *  - SQLGetInfo(SQL_DRIVER_NAME) names the Access driver, as TeldaRix's
 *    GetDBSystemIDFromConnectionType reads OdbcConnection.Driver;
 *  - SQLDriverConnect takes the Access key Dbq= as the database file (sqliteodbc reads Database=);
 *  - SQLPrepare and SQLExecDirect turn Jet's @name parameter markers into ?, @@IDENTITY into
 *    last_insert_rowid() and #...# date literals into quoted text in the form sqliteodbc stores
 *    dates in; quoted text and [names] stay as they are.
 * The driver manager finds every other function in libsqlite3odbc.so, which this library is
 * linked against. setup.sh beside this file builds it and registers it with unixODBC.
 */
#include <ctype.h>
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sql.h>
#include <sqlext.h>

#define DRIVER_NAME "Microsoft Access Driver (*.mdb)"

/* The same function in libsqlite3odbc.so; SQLITEODBC is its full path, given by setup.sh. */
static void *real(const char *name)
{
    static void *lib;
    if (!lib) lib = dlopen(SQLITEODBC, RTLD_NOW);
    return lib ? dlsym(lib, name) : NULL;
}

static int is_name_char(char c)
{
    return isalnum((unsigned char)c) || c == '_' || (unsigned char)c >= 0x80;
}

/* Jet SQL to SQLite SQL, in a new string the caller frees; no piece grows to thrice its size. */
static char *jet_to_sqlite(const char *in, SQLINTEGER len)
{
    size_t n = len == SQL_NTS ? strlen(in) : (size_t)len, i = 0;
    char *out = malloc(3 * n + 1), *o = out;
    const char *close;
    if (!out) return NULL;
    while (i < n) {
        char c = in[i];
        if (c == '\'' || c == '"' || c == '[') {
            /* Copied as it stands up to its end; a doubled '' starts the next piece. */
            char end = c == '[' ? ']' : c;
            *o++ = in[i++];
            while (i < n && in[i] != end) *o++ = in[i++];
            if (i < n) *o++ = in[i++];
        } else if (c == '@' && n - i >= 10 && strncasecmp(in + i, "@@IDENTITY", 10) == 0
                   && (i + 10 == n || !is_name_char(in[i + 10]))) {
            memcpy(o, "last_insert_rowid()", 19);
            o += 19;
            i += 10;
        } else if (c == '@' && i + 1 < n && is_name_char(in[i + 1])) {
            *o++ = '?';
            for (i++; i < n && is_name_char(in[i]); i++) {}
        } else if (c == '#' && i + 1 < n && (close = memchr(in + i + 1, '#', n - i - 1))) {
            /* sqliteodbc stores a bound date as "yyyy-MM-dd HH:mm:ss.fff" text; a Jet date
               compares as a point in time, so #yyyy-MM-dd[ HH:mm:ss]# is padded to that form. */
            size_t k = close - (in + i + 1);
            *o++ = '\'';
            memcpy(o, in + i + 1, k);
            o += k;
            if (k == 10 && in[i + 5] == '-') o = stpcpy(o, " 00:00:00.000");
            else if (k == 19 && in[i + 14] == ':') o = stpcpy(o, ".000");
            *o++ = '\'';
            i += k + 2;
        } else {
            *o++ = in[i++];
        }
    }
    *o = '\0';
    return out;
}

/* SQLPrepare or SQLExecDirect of sqliteodbc, on the SQL text in SQLite's form. */
static SQLRETURN with_sqlite_sql(const char *name, SQLHSTMT stmt, SQLCHAR *sql, SQLINTEGER len)
{
    SQLRETURN (*call)(SQLHSTMT, SQLCHAR *, SQLINTEGER) = real(name);
    char *s = jet_to_sqlite((char *)sql, len);
    SQLRETURN ret = s ? call(stmt, (SQLCHAR *)s, SQL_NTS) : SQL_ERROR;
    free(s);
    return ret;
}

SQLRETURN SQL_API SQLPrepare(SQLHSTMT stmt, SQLCHAR *sql, SQLINTEGER len)
{
    return with_sqlite_sql("SQLPrepare", stmt, sql, len);
}

SQLRETURN SQL_API SQLExecDirect(SQLHSTMT stmt, SQLCHAR *sql, SQLINTEGER len)
{
    return with_sqlite_sql("SQLExecDirect", stmt, sql, len);
}

SQLRETURN SQL_API SQLDriverConnect(SQLHDBC dbc, SQLHWND win, SQLCHAR *in, SQLSMALLINT len,
                                   SQLCHAR *out, SQLSMALLINT max, SQLSMALLINT *outlen,
                                   SQLUSMALLINT completion)
{
    SQLRETURN (*connect)(SQLHDBC, SQLHWND, SQLCHAR *, SQLSMALLINT, SQLCHAR *, SQLSMALLINT,
                         SQLSMALLINT *, SQLUSMALLINT) = real("SQLDriverConnect");
    const char *s = (const char *)in;
    size_t n = len == SQL_NTS ? strlen(s) : (size_t)len, i = 0, k;
    char *cs = malloc(3 * n + 1), *o = cs;   /* "Dbq=" (4) becomes "Database=" (9) */
    SQLRETURN ret;
    if (!cs) return SQL_ERROR;
    while (i < n) {
        /* At the start of a key: leading blanks, then the key up to '='. */
        while (i < n && s[i] == ' ') *o++ = s[i++];
        for (k = i; k < n && s[k] != '=' && s[k] != ';'; k++) {}
        while (k > i && s[k - 1] == ' ') k--;
        if (k - i == 3 && strncasecmp(s + i, "DBQ", 3) == 0) {
            memcpy(o, "Database", 8);
            o += 8;
            i = k;
        }
        /* The rest of the pair, a {braced} value whole, up to and with its ';'. */
        while (i < n && s[i] != ';') {
            if (s[i] == '{')
                while (i < n && s[i] != '}') *o++ = s[i++];
            if (i < n) *o++ = s[i++];
        }
        if (i < n) *o++ = s[i++];
    }
    *o = '\0';
    ret = connect(dbc, win, (SQLCHAR *)cs, SQL_NTS, out, max, outlen, completion);
    free(cs);
    return ret;
}

SQLRETURN SQL_API SQLGetInfo(SQLHDBC dbc, SQLUSMALLINT type, SQLPOINTER val, SQLSMALLINT max,
                             SQLSMALLINT *len)
{
    SQLRETURN (*get_info)(SQLHDBC, SQLUSMALLINT, SQLPOINTER, SQLSMALLINT, SQLSMALLINT *) =
        real("SQLGetInfo");
    if (type != SQL_DRIVER_NAME)
        return get_info(dbc, type, val, max, len);
    if (len) *len = (SQLSMALLINT)strlen(DRIVER_NAME);
    if (val && max > 0) {
        strncpy(val, DRIVER_NAME, max - 1);
        ((char *)val)[max - 1] = '\0';
    }
    return max > (SQLSMALLINT)strlen(DRIVER_NAME) ? SQL_SUCCESS : SQL_SUCCESS_WITH_INFO;
}
