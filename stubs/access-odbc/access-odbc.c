/*
 * Stand-in for the Microsoft Access ODBC driver ("Microsoft Access Driver (*.mdb)"), which this
 * machine lacks. It hands every ODBC call on to Debian's SQLite ODBC driver (libsqlite3odbc.so,
 * package libsqliteodbc) and does only what that driver lacks of the Access driver:
 *  - SQLGetInfo(SQL_DRIVER_NAME) names the Access driver, as TeldaRix's
 *    GetDBSystemIDFromConnectionType reads OdbcConnection.Driver;
 *  - SQLDriverConnect takes the Access key Dbq= as the database file (sqliteodbc reads Database=);
 *  - SQLPrepare and SQLExecDirect turn Jet's @name parameter markers into ?, @@IDENTITY into
 *    last_insert_rowid() and #...# date literals into quoted text in the form sqliteodbc stores
 *    dates in; quoted text and [names] stay as they are;
 *  - SQLBindParameter takes Decimal (SQL_C_NUMERIC) and Guid (SQL_C_GUID) parameters, which
 *    sqliteodbc refuses, and hands them on as text: the number ("12.34") and the Guid's usual form
 *    ("0f8fad5b-d9cb-469f-a165-70867728950e"); SQLSetDescField takes the type, precision, scale
 *    and buffer that Mono sets again on the parameter descriptor.
 * The driver manager finds every other function in libsqlite3odbc.so, which this library is
 * linked against. setup.sh beside this file builds it and registers it with unixODBC.
 */
#include <ctype.h>
#include <dlfcn.h>
#include <pthread.h>
#include <stdio.h>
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

/* A Decimal (SQL_C_NUMERIC) or Guid (SQL_C_GUID) parameter, whose C types sqliteodbc refuses: it
   is bound to sqliteodbc as the text in buf, written from the caller's value at each execute. */
struct as_text {
    struct as_text *next;
    SQLHSTMT stmt;
    SQLUSMALLINT num;
    SQLSMALLINT type, scale;
    SQLPOINTER val;
    SQLLEN *ind, len;
    char buf[48];   /* 39 digits, sign, point and zeros up to scale 38; or a Guid's 36 */
};
static struct as_text *texts;
/* unixODBC lets calls on different connections run at once (a finalizer thread may free one). */
static pthread_mutex_t texts_lock = PTHREAD_MUTEX_INITIALIZER;

/* Drops what is held for the statement's parameter num, or for all its parameters when num is 0. */
static void forget(SQLHSTMT stmt, SQLUSMALLINT num)
{
    struct as_text **pp = &texts, *p;
    pthread_mutex_lock(&texts_lock);
    while ((p = *pp)) {
        if (p->stmt == stmt && (!num || p->num == num)) {
            *pp = p->next;
            free(p);
        } else {
            pp = &p->next;
        }
    }
    pthread_mutex_unlock(&texts_lock);
}

/* Each held parameter of the statement as text: a Decimal as its number ("-12.34"), a Guid in
   its usual form ("0f8fad5b-d9cb-469f-a165-70867728950e"). */
static void write_texts(SQLHSTMT stmt)
{
    struct as_text *p;
    pthread_mutex_lock(&texts_lock);
    for (p = texts; p; p = p->next) {
        if (p->stmt != stmt) continue;
        p->len = p->ind && *p->ind == SQL_NULL_DATA ? SQL_NULL_DATA : SQL_NTS;
        if (p->len == SQL_NULL_DATA) continue;
        if (p->type == SQL_C_GUID) {
            SQLGUID *g = p->val;
            sprintf(p->buf, "%08x-%04x-%04x-%02x%02x-%02x%02x%02x%02x%02x%02x", (unsigned)g->Data1,
                    g->Data2, g->Data3, g->Data4[0], g->Data4[1], g->Data4[2], g->Data4[3],
                    g->Data4[4], g->Data4[5], g->Data4[6], g->Data4[7]);
        } else {
            /* val[] is the unsigned value, least significant byte first; digits are written
               from the end, the point after scale of them. */
            SQL_NUMERIC_STRUCT *n = p->val;
            unsigned __int128 v = 0;
            char *o = p->buf + sizeof p->buf;
            int i;
            for (i = SQL_MAX_NUMERIC_LEN - 1; i >= 0; i--) v = v << 8 | n->val[i];
            *--o = '\0';
            for (i = 0; v || i <= p->scale; i++, v /= 10) {
                if (i == p->scale && i > 0) *--o = '.';
                *--o = '0' + (int)(v % 10);
            }
            if (!n->sign) *--o = '-';
            memmove(p->buf, o, p->buf + sizeof p->buf - o);
        }
    }
    pthread_mutex_unlock(&texts_lock);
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
    write_texts(stmt);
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

SQLRETURN SQL_API SQLBindParameter(SQLHSTMT stmt, SQLUSMALLINT num, SQLSMALLINT io,
                                   SQLSMALLINT ctype, SQLSMALLINT sqltype, SQLULEN size,
                                   SQLSMALLINT digits, SQLPOINTER val, SQLLEN max, SQLLEN *ind)
{
    SQLRETURN (*bind)(SQLHSTMT, SQLUSMALLINT, SQLSMALLINT, SQLSMALLINT, SQLSMALLINT, SQLULEN,
                      SQLSMALLINT, SQLPOINTER, SQLLEN, SQLLEN *) = real("SQLBindParameter");
    struct as_text *p;
    forget(stmt, num);
    if (ctype != SQL_C_NUMERIC && ctype != SQL_C_GUID)
        return bind(stmt, num, io, ctype, sqltype, size, digits, val, max, ind);
    if (!(p = calloc(1, sizeof *p))) return SQL_ERROR;
    p->stmt = stmt;
    p->num = num;
    p->type = ctype;
    p->val = val;
    p->ind = ind;
    pthread_mutex_lock(&texts_lock);
    p->next = texts;
    texts = p;
    pthread_mutex_unlock(&texts_lock);
    return bind(stmt, num, io, SQL_C_CHAR, ctype == SQL_C_GUID ? SQL_VARCHAR : sqltype,
                sizeof p->buf - 1, digits, p->buf, sizeof p->buf, &p->len);
}

SQLRETURN SQL_API SQLExecute(SQLHSTMT stmt)
{
    SQLRETURN (*execute)(SQLHSTMT) = real("SQLExecute");
    write_texts(stmt);
    return execute(stmt);
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT stmt, SQLUSMALLINT option)
{
    SQLRETURN (*free_stmt)(SQLHSTMT, SQLUSMALLINT) = real("SQLFreeStmt");
    if (option == SQL_RESET_PARAMS) forget(stmt, 0);
    return free_stmt(stmt, option);
}

/* unixODBC frees a statement here, also for SQLFreeStmt(SQL_DROP). */
SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE handle)
{
    SQLRETURN (*free_handle)(SQLSMALLINT, SQLHANDLE) = real("SQLFreeHandle");
    if (type == SQL_HANDLE_STMT) forget(handle, 0);
    return free_handle(type, handle);
}

/* Mono sets a Decimal parameter's type, precision, scale and buffer again through the statement's
   parameter descriptor (SQL_ATTR_APP_PARAM_DESC). sqliteodbc has no descriptors (its handle is a
   dummy and SQLGetFunctions leaves SQLSetDescField out, so unixODBC refuses the call); here the
   statement is its own parameter descriptor, and the fields of a parameter held as text are taken. */
SQLRETURN SQL_API SQLGetStmtAttr(SQLHSTMT stmt, SQLINTEGER attr, SQLPOINTER val, SQLINTEGER max,
                                 SQLINTEGER *len)
{
    SQLRETURN (*get_attr)(SQLHSTMT, SQLINTEGER, SQLPOINTER, SQLINTEGER, SQLINTEGER *) =
        real("SQLGetStmtAttr");
    if (attr != SQL_ATTR_APP_PARAM_DESC)
        return get_attr(stmt, attr, val, max, len);
    *(SQLHDESC *)val = stmt;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetFunctions(SQLHDBC dbc, SQLUSMALLINT func, SQLUSMALLINT *supported)
{
    SQLRETURN (*get_functions)(SQLHDBC, SQLUSMALLINT, SQLUSMALLINT *) = real("SQLGetFunctions");
    SQLRETURN ret = get_functions(dbc, func, supported);
    if (func == SQL_API_ODBC3_ALL_FUNCTIONS)
        supported[SQL_API_SQLSETDESCFIELD >> 4] |= 1 << (SQL_API_SQLSETDESCFIELD & 15);
    return ret;
}

SQLRETURN SQL_API SQLSetDescField(SQLHDESC desc, SQLSMALLINT rec, SQLSMALLINT field,
                                  SQLPOINTER val, SQLINTEGER len)
{
    SQLRETURN (*set_field)(SQLHDESC, SQLSMALLINT, SQLSMALLINT, SQLPOINTER, SQLINTEGER) =
        real("SQLSetDescField");
    struct as_text *p;
    pthread_mutex_lock(&texts_lock);
    for (p = texts; p && (p->stmt != desc || p->num != rec); p = p->next) {}
    if (p && field == SQL_DESC_TYPE && (SQLLEN)val == p->type) {}
    else if (p && field == SQL_DESC_PRECISION) {}   /* the text holds every digit */
    else if (p && field == SQL_DESC_SCALE) p->scale = (SQLSMALLINT)(SQLLEN)val;
    else if (p && field == SQL_DESC_DATA_PTR) p->val = val;
    else p = NULL;
    pthread_mutex_unlock(&texts_lock);
    return p ? SQL_SUCCESS : set_field(desc, rec, field, val, len);
}
