/* Stand-in for the Windows user32.dll functions that the program declares (there is no user32
 * under Mono on Linux). Built by the build as stubs/bin/libuser32.so; each program's App.config
 * maps user32 to it with <dllmap>.
 * 002 pelnelor (Module1.vb): SetSystemCursor.
 * 003 SetupHelper (Helper.cs, SQLExprHelper.cs): EnumWindows, GetWindowThreadProcessId, IsWindowVisible,
 * SetForegroundWindow. */
#include <stdint.h>

/* System cursor table: SetSystemCursor replaces the cursor of system id `id` (32512 OCR_NORMAL ...)
 * with `hcur`. As in Win32 it returns nonzero on success and 0 for a null handle. */
#define SYSCURSOR_FIRST 32512
#define SYSCURSOR_COUNT 160
static int32_t sysCursors[SYSCURSOR_COUNT];

int32_t SetSystemCursor(int32_t hcur, int32_t id)
{
    if (hcur == 0 || id < SYSCURSOR_FIRST || id >= SYSCURSOR_FIRST + SYSCURSOR_COUNT)
        return 0;
    sysCursors[id - SYSCURSOR_FIRST] = hcur;
    return 1;
}

/* Top-level windows: no Win32 window exists here, so the list is empty. EnumWindows calls the callback
 * once per window (none) and returns nonzero; the other calls answer as Win32 does for a handle that is
 * not a window: 0. */
typedef int32_t (*WNDENUMPROC)(int32_t hwnd, int32_t lParam);

int32_t EnumWindows(WNDENUMPROC callback, int32_t lParam)
{
    (void)callback;
    (void)lParam;
    return 1;
}

uint32_t GetWindowThreadProcessId(void *hwnd, uint32_t *processId)
{
    (void)hwnd;
    if (processId)
        *processId = 0;
    return 0;
}

int32_t IsWindowVisible(void *hwnd)
{
    (void)hwnd;
    return 0;
}

int32_t SetForegroundWindow(void *hwnd)
{
    (void)hwnd;
    return 0;
}
