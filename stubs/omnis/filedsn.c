/*
 * Stand-in for the FILEDSN= support of the Windows ODBC driver manager, which unixODBC's
 * SQLDriverConnectW lacks. This library defines SQLDriverConnectW only: a connection string
 * "FILEDSN=<file>" is replaced by the file's DRIVER, DataFilePath (as Database), Username and
 * Password, and handed on to unixODBC. It is linked to libodbc so that every other ODBC call
 * resolves there; Mono reaches it through a dllmap of libodbc.so.2.
 */
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>
#include <sql.h>
#include <sqlext.h>
#include <sqlucode.h>

typedef SQLRETURN (*driver_connect_w)(SQLHDBC, SQLHWND, SQLWCHAR *, SQLSMALLINT, SQLWCHAR *, SQLSMALLINT, SQLSMALLINT *, SQLUSMALLINT);

/* Windows paths are written with backslashes. */
static void slashes(char *text)
{
    for (; *text; text++)
        if (*text == '\\') *text = '/';
}

/* The value of "key=" in the file DSN's lines, without the line end. */
static void dsn_value(const char *dsn, const char *key, char *value, size_t size)
{
    const char *line = dsn;
    size_t length = strlen(key);
    value[0] = 0;
    while (line && *line) {
        if (strncasecmp(line, key, length) == 0 && line[length] == '=') {
            snprintf(value, size, "%.*s", (int)strcspn(line + length + 1, "\r\n"), line + length + 1);
            return;
        }
        line = strchr(line, '\n');
        if (line) line++;
    }
}

SQLRETURN SQL_API SQLDriverConnectW(SQLHDBC connection, SQLHWND window, SQLWCHAR *in, SQLSMALLINT in_length,
                                    SQLWCHAR *out, SQLSMALLINT out_size, SQLSMALLINT *out_length, SQLUSMALLINT completion)
{
    static driver_connect_w next;
    char text[4096], dsn[8192], driver[512], database[2048], user[512], password[512];
    SQLWCHAR wide[4096];
    size_t i, n = 0;
    FILE *file;

    if (!next) next = (driver_connect_w)dlsym(dlopen("libodbc.so.2", RTLD_LAZY), "SQLDriverConnectW");
    while ((in_length == SQL_NTS ? in[n] != 0 : n < (size_t)in_length) && n < sizeof text - 1) {
        text[n] = (char)in[n];
        n++;
    }
    text[n] = 0;
    if (strncasecmp(text, "FILEDSN=", 8) != 0)
        return next(connection, window, in, in_length, out, out_size, out_length, completion);

    slashes(text + 8);
    if (!(file = fopen(text + 8, "r")))
        return SQL_ERROR;
    n = fread(dsn, 1, sizeof dsn - 1, file);
    dsn[n] = 0;
    fclose(file);
    dsn_value(dsn, "DRIVER", driver, sizeof driver);
    dsn_value(dsn, "DataFilePath", database, sizeof database);
    dsn_value(dsn, "Username", user, sizeof user);
    dsn_value(dsn, "Password", password, sizeof password);
    slashes(database);
    n = (size_t)snprintf(text, sizeof text, "DRIVER={%s};Database=%s;UID=%s;PWD=%s", driver, database, user, password);
    for (i = 0; i <= n && i < sizeof wide / sizeof wide[0]; i++)
        wide[i] = (SQLWCHAR)(unsigned char)text[i];
    return next(connection, window, wide, SQL_NTS, out, out_size, out_length, completion);
}
