/*
 * Stands in for the window functions of Windows' user32 that the program calls (finding, reading,
 * activating and clicking the measuring software's windows and dialogs, and drawing borders),
 * so the program runs under Mono, which has no user32. Built as libuser32.so; the dllmap in
 * PCDMIS_OI.exe.config sends the program's "user32" and "user32.dll" calls here.
 *
 * There are no Windows windows here: the measuring software's windows are not there, and the
 * program's own windows are X11 windows, not Windows ones. The only window is the desktop, which
 * has no child windows. So every function answers as Windows does for a handle that names no
 * window: nothing found (0), no text, no rectangle, not enabled, no device context, nothing sent.
 * The desktop answers as the Windows desktop does: its class, its style, enabled, no text, no
 * windows below it; its size is not known here, so GetWindowRect gives none.
 * Handles are compared on their low 32 bits, as Windows does with window handles.
 */
#include <stdint.h>
#include <string.h>

typedef intptr_t HWND;
typedef struct { int32_t left, top, right, bottom; } RECT;

#define DESKTOP 0x10010
#define DESKTOP_CLASS "#32769"
#define DESKTOP_STYLE ((int32_t)0x96000000) /* WS_POPUP | WS_VISIBLE | WS_CLIPSIBLINGS | WS_CLIPCHILDREN */
#define GWL_STYLE (-16)

static int is_desktop(HWND h) { return (uint32_t)h == DESKTOP; }

HWND GetDesktopWindow(void) { return DESKTOP; }

/* The desktop has no child windows and no siblings; no other window exists. */
HWND GetWindow(HWND hwnd, uint32_t cmd) { (void)hwnd; (void)cmd; return 0; }
HWND GetDlgItem(HWND dlg, int id) { (void)dlg; (void)id; return 0; }
HWND FindWindowA(const char *cls, const char *title) { (void)cls; (void)title; return 0; }
HWND FindWindowExA(HWND parent, HWND after, const char *cls, const char *title)
{ (void)parent; (void)after; (void)cls; (void)title; return 0; }

int32_t GetWindowLongA(HWND hwnd, int index) { return is_desktop(hwnd) && index == GWL_STYLE ? DESKTOP_STYLE : 0; }

/* No window has text; the buffer gets an empty string, as Windows writes one. */
int GetWindowTextLengthA(HWND hwnd) { (void)hwnd; return 0; }
int GetWindowTextA(HWND hwnd, char *text, int max)
{
    (void)hwnd;
    if (text && max > 0) text[0] = 0;
    return 0;
}

int GetClassNameA(HWND hwnd, char *name, int max)
{
    if (!is_desktop(hwnd) || !name || max <= 0) return 0;
    strncpy(name, DESKTOP_CLASS, max - 1);
    name[max - 1] = 0;
    return (int)strlen(name);
}

int IsWindowEnabled(HWND hwnd) { return is_desktop(hwnd); }
int IsIconic(HWND hwnd) { (void)hwnd; return 0; }
int IsZoomed(HWND hwnd) { (void)hwnd; return 0; }
int GetWindowRect(HWND hwnd, RECT *rect) { (void)hwnd; (void)rect; return 0; }

/* Nothing to activate, move, restore or send to. */
int SetForegroundWindow(HWND hwnd) { (void)hwnd; return 0; }
HWND SetActiveWindow(HWND hwnd) { (void)hwnd; return 0; }
int OpenIcon(HWND hwnd) { (void)hwnd; return 0; }
int SetWindowPos(HWND hwnd, HWND after, int x, int y, int cx, int cy, uint32_t flags)
{ (void)hwnd; (void)after; (void)x; (void)y; (void)cx; (void)cy; (void)flags; return 0; }
intptr_t SendMessageA(HWND hwnd, uint32_t msg, uintptr_t wparam, intptr_t lparam)
{ (void)hwnd; (void)msg; (void)wparam; (void)lparam; return 0; }
intptr_t SendDlgItemMessageA(HWND dlg, int id, uint32_t msg, uintptr_t wparam, intptr_t lparam)
{ (void)dlg; (void)id; (void)msg; (void)wparam; (void)lparam; return 0; }

/* No window has a device context here. */
void *GetDC(HWND hwnd) { (void)hwnd; return 0; }
int ReleaseDC(HWND hwnd, void *dc) { (void)hwnd; (void)dc; return 0; }
