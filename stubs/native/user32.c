/* Stand-in for Windows' user32.dll (not Windows): the window calls the code P/Invokes. There are no native
   windows here; the calls keep what they are told (focus, parent, window long, shown state) and report it back. */
#include <stdint.h>

static intptr_t focus;
intptr_t SetFocus(intptr_t hwnd) { intptr_t old = focus; focus = hwnd; return old; }
intptr_t SendMessageA(intptr_t hwnd, int msg, intptr_t wparam, intptr_t lparam) { return 0; }

#define MAXW 64
static int wnd[MAXW], parent[MAXW], longv[MAXW], shown[MAXW], nw;
static int slot(int h) {
    for (int i = 0; i < nw; i++) if (wnd[i] == h) return i;
    if (nw == MAXW) return 0;
    wnd[nw] = h; return nw++;
}
int SetParent(int child, int newParent) { int i = slot(child), old = parent[i]; parent[i] = newParent; return old; }
int SetWindowLongA(int hwnd, int index, int value) { int i = slot(hwnd), old = longv[i]; longv[i] = value; return old; }
int ShowWindow(int hwnd, int cmd) { int i = slot(hwnd), was = shown[i]; shown[i] = cmd != 0; return was; }
int DestroyIcon(intptr_t icon) { return 1; } /* no icons are kept here: destroying one succeeds */
