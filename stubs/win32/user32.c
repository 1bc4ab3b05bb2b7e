/* user32.c: stand-in for the user32 functions that Win32API.vb and NativeMethods.vb declare,
   built as libuser32.so. There are no Windows windows here: each answers as Windows does when
   there is nothing to act on. */
#include "win32.h"

typedef struct { int32_t Left, Top, Right, Bottom; } RECT;

/* No window handles the message. */
intptr_t SendMessageW(intptr_t hWnd, DWORD Msg, intptr_t wParam, intptr_t lParam)
{
    return 0;
}

/* A broadcast reaches no window and succeeds. */
BOOL SendNotifyMessageW(void *hWnd, DWORD Msg, intptr_t wParam, intptr_t lParam)
{
    return 1;
}

/* No window has a rectangle: ERROR_INVALID_WINDOW_HANDLE. */
BOOL GetWindowRect(void *hWnd, RECT *lpRect)
{
    return FAIL_WITH(1400);
}

BOOL AllowSetForegroundWindow(DWORD dwProcessId)
{
    return 1;
}

BOOL LockSetForegroundWindow(DWORD uLockCode)
{
    return 1;
}

/* The same name gives the same message number in every process, within 0xC000-0xFFFF. */
DWORD RegisterWindowMessageW(const WCHAR *lpString)
{
    DWORD h = 5381;
    for (; lpString && *lpString; lpString++) h = h * 33 + *lpString;
    return 0xC000 + h % 0x4000;
}
