/*
 * Stand-in for Windows' user32.dll, built as libuser32.so so that Mono finds it for
 * LinkerUDP's `Declare ... Lib "user32"`. Hamlog ("TThwin"), JTAlert ("AutoIt v3 GUI")
 * and hQSL ("TThmlQSL") can't run here: this plays their windows, with the functions
 * that LinkerUDP calls and no others.
 *
 *   USER32_WINDOWS  comma-separated window classes that are open, e.g. "TThwin,TThmlQSL";
 *                   FindWindowA gives each its place in the list (1, 2, ...) as handle.
 *   USER32_LOG      file that gets one line per message an open window receives
 *                   (standard error when unset):
 *                     <class> WM_COPYDATA <dwData>:<text>
 *                     <class> WM_COMMAND <id>
 *
 * Only the open hQSL window has a menu: item i of submenu n has the id (n+1)*100 + i+1.
 * Hamlog's replies (WM_COPYDATA codes 111 and 112 answered to the sender) are not played.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define WM_COPYDATA 0x004A
#define WM_COMMAND 0x0111
#define HQSL_CLASS "TThmlQSL"
#define MENU_FLAG 0x10000

typedef struct {
    uintptr_t dwData;
    uint32_t cbData;
    const char *lpData;
} COPYDATASTRUCT;

/* Copies the class of the window with handle hwnd into buf; 0 when no such window is open. */
static int window_class(uintptr_t hwnd, char *buf, size_t size)
{
    const char *list = getenv("USER32_WINDOWS");
    uintptr_t n = 1;

    if (list == NULL || hwnd == 0)
        return 0;
    for (;;) {
        size_t len = strcspn(list, ",");
        if (n == hwnd && len > 0 && len < size) {
            memcpy(buf, list, len);
            buf[len] = '\0';
            return 1;
        }
        if (list[len] == '\0')
            return 0;
        list += len + 1;
        n++;
    }
}

uintptr_t FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    char cls[256];
    uintptr_t h;

    (void)lpWindowName;
    for (h = 1; window_class(h, cls, sizeof cls); h++)
        if (lpClassName != NULL && strcmp(cls, lpClassName) == 0)
            return h;
    return 0;
}

intptr_t SendMessageA(uintptr_t hWnd, uint32_t Msg, uintptr_t wParam, intptr_t lParam)
{
    const char *path = getenv("USER32_LOG");
    char cls[256];
    FILE *out;

    if (!window_class(hWnd, cls, sizeof cls))
        return 0;
    out = path != NULL ? fopen(path, "a") : stderr;
    if (out == NULL)
        return 0;
    if (Msg == WM_COPYDATA) {
        const COPYDATASTRUCT *cds = (const COPYDATASTRUCT *)lParam;
        fprintf(out, "%s WM_COPYDATA %lu:%.*s\n", cls, (unsigned long)cds->dwData,
                (int)strnlen(cds->lpData, cds->cbData), cds->lpData);
    } else if (Msg == WM_COMMAND) {
        fprintf(out, "%s WM_COMMAND %lu\n", cls, (unsigned long)wParam);
    }
    if (out != stderr)
        fclose(out);
    return 0;
}

/* A menu handle is the window's handle with MENU_FLAG; a submenu's adds (position+1) << 24. */
uintptr_t GetMenu(uintptr_t hWnd)
{
    char cls[256];

    if (window_class(hWnd, cls, sizeof cls) && strcmp(cls, HQSL_CLASS) == 0)
        return hWnd | MENU_FLAG;
    return 0;
}

uintptr_t GetSubMenu(uintptr_t hMenu, int nPos)
{
    if (!(hMenu & MENU_FLAG) || hMenu >> 24 != 0 || nPos < 0)
        return 0;
    return hMenu | ((uintptr_t)(nPos + 1) << 24);
}

uint32_t GetMenuItemID(uintptr_t hMenu, int nPos)
{
    if (!(hMenu & MENU_FLAG) || hMenu >> 24 == 0 || nPos < 0)
        return 0xFFFFFFFFu;
    return (uint32_t)((hMenu >> 24) * 100 + nPos + 1);
}
