/* Stand-in for the Windows user32.dll entry points the add-in declares (Allgemeines.vb): GetDesktopWindow,
 * EnumWindows, GetWindowTextA, GetWindowTextLengthA, SetForegroundWindow, PostMessageA and
 * GetForegroundWindow. There are no other top-level windows to find here: EnumWindows calls back for
 * none, and the calls on a window handle fail as for a window that does not exist. Built with gcc into
 * libuser32.so next to the add-in DLL, where Mono finds it for Lib "user32" and Lib "user32.dll". */

#if defined(__i386__)
#define WINAPI __attribute__((stdcall))
#else
#define WINAPI
#endif

typedef int (WINAPI *WNDENUMPROC)(int hwnd, int lParam);

/* Handle of the desktop window (never 0, as on Windows). */
#define DESKTOP_WINDOW 0x10010

WINAPI int GetDesktopWindow(void)
{
    return DESKTOP_WINDOW;
}

/* No foreground window. */
WINAPI int GetForegroundWindow(void)
{
    return 0;
}

/* Calls lpEnumFunc once per top-level window: there are none, so it is not called. Returns TRUE. */
WINAPI int EnumWindows(WNDENUMPROC lpEnumFunc, int lParam)
{
    (void)lpEnumFunc; (void)lParam;
    return 1;
}

WINAPI int GetWindowTextLengthA(int hwnd)
{
    (void)hwnd;
    return 0;
}

/* Writes the (empty) title of hwnd into lpString and returns its length. */
WINAPI int GetWindowTextA(int hwnd, char *lpString, int nMaxCount)
{
    (void)hwnd;
    if (lpString != 0 && nMaxCount > 0)
        lpString[0] = '\0';
    return 0;
}

WINAPI int SetForegroundWindow(int hwnd)
{
    (void)hwnd;
    return 0;
}

WINAPI int PostMessageA(int hwnd, int Msg, int wParam, int lParam)
{
    (void)hwnd; (void)Msg; (void)wParam; (void)lParam;
    return 0;
}
