/* Stand-in for the Windows kernel32.dll entry points the add-in declares (language.vb, Allgemeines.vb):
 * GetPrivateProfileStringA and GetEnvironmentVariableA. Built with gcc into libkernel32.so next to the
 * add-in DLL, where Mono finds it for Lib "kernel32". Mono passes ANSI strings as UTF-8, so the
 * Windows-1252 text of the INI file is returned as UTF-8. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#if defined(__i386__)
#define WINAPI __attribute__((stdcall))
#else
#define WINAPI
#endif

extern char **environ;

/* Unicode code points of the Windows-1252 bytes 0x80..0x9F (unassigned bytes map to themselves). */
static const unsigned short cp1252_80_9f[32] = {
    0x20AC, 0x0081, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021,
    0x02C6, 0x2030, 0x0160, 0x2039, 0x0152, 0x008D, 0x017D, 0x008F,
    0x0090, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014,
    0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x009D, 0x017E, 0x0178
};

/* Copies src to dst (room for size bytes) as NUL-terminated text, converting from Windows-1252 to
 * UTF-8 when ansi is set; a character that does not fit whole is left out. Returns the bytes written
 * without the NUL. */
static int copy_text(char *dst, int size, const char *src, int ansi)
{
    int n = 0;
    for (; *src; src++) {
        unsigned char c = (unsigned char)*src;
        unsigned int u = c;
        char enc[3];
        int len;
        if (ansi && c >= 0x80 && c <= 0x9F)
            u = cp1252_80_9f[c - 0x80];
        if (!ansi || u < 0x80) {
            enc[0] = (char)c;
            len = 1;
        } else if (u < 0x800) {
            enc[0] = (char)(0xC0 | (u >> 6));
            enc[1] = (char)(0x80 | (u & 0x3F));
            len = 2;
        } else {
            enc[0] = (char)(0xE0 | (u >> 12));
            enc[1] = (char)(0x80 | ((u >> 6) & 0x3F));
            enc[2] = (char)(0x80 | (u & 0x3F));
            len = 3;
        }
        if (n + len > size - 1)
            break;
        memcpy(dst + n, enc, len);
        n += len;
    }
    dst[n] = '\0';
    return n;
}

/* Removes blanks at both ends of s in place and returns the new start. */
static char *trim(char *s)
{
    char *e;
    while (*s == ' ' || *s == '\t')
        s++;
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n'))
        *--e = '\0';
    return s;
}

/* Looks up key in [section] of an INI file: section and key names ignore case, blanks around them and
 * around the value are dropped, a line starting with ';' is a comment, the first match wins and one pair
 * of enclosing quotes is removed. The value (or lpDefault when the key is missing) is copied to
 * lpReturnedString, at most nSize - 1 bytes plus NUL; the return value is the number of bytes copied. */
WINAPI int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                                    char *lpReturnedString, int nSize, const char *lpFileName)
{
    char *path, *p, *line = NULL;
    size_t cap = 0;
    FILE *f;
    int insection = 0, found = 0, n = 0;

    if (lpReturnedString == NULL || nSize <= 0)
        return 0;
    if (lpAppName != NULL && lpKeyName != NULL && lpFileName != NULL) {
        /* The add-in builds the path with a backslash. */
        path = strdup(lpFileName);
        for (p = path; *p; p++)
            if (*p == '\\')
                *p = '/';
        f = fopen(path, "rb");
        free(path);
        if (f != NULL) {
            while (!found && getline(&line, &cap, f) != -1) {
                char *s = trim(line), *eq, *value;
                size_t len;
                if (*s == '[') {
                    char *close = strchr(s, ']');
                    if (close != NULL)
                        *close = '\0';
                    insection = strcasecmp(trim(s + 1), lpAppName) == 0;
                    continue;
                }
                if (!insection || *s == ';' || (eq = strchr(s, '=')) == NULL)
                    continue;
                *eq = '\0';
                if (strcasecmp(trim(s), lpKeyName) != 0)
                    continue;
                value = trim(eq + 1);
                len = strlen(value);
                if (len >= 2 && (value[0] == '"' || value[0] == '\'') && value[len - 1] == value[0]) {
                    value[len - 1] = '\0';
                    value++;
                }
                n = copy_text(lpReturnedString, nSize, value, 1);
                found = 1;
            }
            free(line);
            fclose(f);
        }
    }
    if (!found) {
        char *def = strdup(lpDefault != NULL ? lpDefault : "");
        n = copy_text(lpReturnedString, nSize, trim(def), 0);
        free(def);
    }
    return n;
}

/* Copies the value of the environment variable lpName (name compared ignoring case, as on Windows) to
 * lpBuffer. Returns its length, the size needed including the NUL when nSize is too small, or 0 when the
 * variable is not set. */
WINAPI int GetEnvironmentVariableA(const char *lpName, char *lpBuffer, int nSize)
{
    const char *value = NULL;
    size_t namelen, len;
    char **e;

    if (lpName == NULL)
        return 0;
    value = getenv(lpName);
    namelen = strlen(lpName);
    for (e = environ; value == NULL && e != NULL && *e != NULL; e++)
        if (strncasecmp(*e, lpName, namelen) == 0 && (*e)[namelen] == '=')
            value = *e + namelen + 1;
    if (value == NULL)
        return 0;
    len = strlen(value);
    if (lpBuffer == NULL || (int)len + 1 > nSize)
        return (int)len + 1;
    memcpy(lpBuffer, value, len + 1);
    return (int)len;
}
