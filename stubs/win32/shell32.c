/* Stand-in for the Windows shell32.dll entry point the add-in declares (Allgemeines.vb): ShellExecuteA,
 * which opens a URL or a local file with its associated program. Here the file or URL is handed to
 * xdg-open (Debian's xdg-utils), which runs in the background. Built with gcc into libshell32.so next to
 * the add-in DLL, where Mono finds it for Lib "shell32.dll". */
#define _GNU_SOURCE
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <unistd.h>
#include <errno.h>
#include <sys/types.h>
#include <sys/wait.h>

#if defined(__i386__)
#define WINAPI __attribute__((stdcall))
#else
#define WINAPI
#endif

/* ShellExecute results: values above 32 mean success. */
#define SE_ERR_FNF 2
#define SE_ERR_NOASSOC 31
#define SE_OK 42

/* True if s starts with a URL scheme such as "http:" (two or more letters, so "C:" is not one). */
static int is_url(const char *s)
{
    const char *p = s;
    while (isalpha((unsigned char)*p) || (p > s && (isdigit((unsigned char)*p) || *p == '+' || *p == '-' || *p == '.')))
        p++;
    return *p == ':' && p - s >= 2;
}

/* True if an executable xdg-open is on PATH. */
static int have_opener(void)
{
    const char *path = getenv("PATH");
    char *copy, *dir, *save = NULL, buf[4096];
    int ok = 0;
    if (path == NULL)
        return 0;
    copy = strdup(path);
    for (dir = strtok_r(copy, ":", &save); dir != NULL && !ok; dir = strtok_r(NULL, ":", &save)) {
        if (strlen(dir) + 10 < sizeof buf) {
            strcpy(buf, dir);
            strcat(buf, "/xdg-open");
            ok = access(buf, X_OK) == 0;
        }
    }
    free(copy);
    return ok;
}

/* Opens lpFile (verb "open" or none): a URL as it is, a local file after turning backslashes into
 * slashes and, if relative, joining it to lpDirectory. Returns 2 for a missing file, 31 if there is no
 * verb or opener for it, else 42. hwnd, lpParameters and nShowCmd are not used. */
WINAPI int ShellExecuteA(int hwnd, const char *lpOperation, const char *lpFile, const char *lpParameters,
                         const char *lpDirectory, int nShowCmd)
{
    char *target, *p;
    pid_t pid;

    (void)hwnd; (void)lpParameters; (void)nShowCmd;
    if (lpFile == NULL || *lpFile == '\0')
        return SE_ERR_FNF;
    if (lpOperation != NULL && *lpOperation != '\0' && strcasecmp(lpOperation, "open") != 0)
        return SE_ERR_NOASSOC;
    if (is_url(lpFile)) {
        target = strdup(lpFile);
    } else {
        size_t dirlen = lpDirectory != NULL ? strlen(lpDirectory) : 0;
        target = malloc(dirlen + strlen(lpFile) + 2);
        target[0] = '\0';
        if (dirlen > 0 && lpFile[0] != '\\' && lpFile[0] != '/') {
            strcpy(target, lpDirectory);
            strcat(target, "/");
        }
        strcat(target, lpFile);
        for (p = target; *p; p++)
            if (*p == '\\')
                *p = '/';
        if (access(target, F_OK) != 0) {
            free(target);
            return SE_ERR_FNF;
        }
    }
    if (!have_opener()) {
        free(target);
        return SE_ERR_NOASSOC;
    }
    /* The child starts xdg-open in a grandchild and exits at once, so nothing is left to wait for. */
    pid = fork();
    if (pid == 0) {
        if (fork() == 0) {
            setsid();
            execlp("xdg-open", "xdg-open", target, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    free(target);
    if (pid < 0)
        return SE_ERR_NOASSOC;
    while (waitpid(pid, NULL, 0) < 0 && errno == EINTR)
        ;
    return SE_OK;
}
