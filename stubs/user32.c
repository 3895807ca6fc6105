/* Stand-in for Windows' user32.dll under Mono: only EnumWindows, GetClassNameA, GetWindowTextA and
   GetWindowThreadProcessId, which modAPIs.BuscarAPP calls. A window handle is the X window id of a
   top-level window on $DISPLAY, where Mono's Windows Forms windows live.
   Build: gcc -shared -fPIC -o stubs/libuser32.so stubs/user32.c -lX11 (Mono finds it on LD_LIBRARY_PATH). */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/Xatom.h>
#include <string.h>

static Display *dpy;

static Display *display(void) {
    if (!dpy) dpy = XOpenDisplay(NULL);
    return dpy;
}

static int copy(const char *from, char *to, int max) {
    int n = from ? strlen(from) : 0;
    if (max <= 0) return 0;
    if (n > max - 1) n = max - 1;
    memcpy(to, from ? from : "", n);
    to[n] = 0;
    return n;
}

/* Calls back for each top-level window until the callback returns 0. */
int EnumWindows(int (*callback)(int, int), int lParam) {
    Window root, parent, *children = NULL;
    unsigned int count, i;
    if (!display() || !XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &children, &count)) return 0;
    for (i = 0; i < count && callback((int)children[i], lParam); i++) ;
    if (children) XFree(children);
    return 1;
}

/* The window's title (WM_NAME); returns its length. */
int GetWindowTextA(int hwnd, char *text, int max) {
    char *name = NULL;
    int n;
    if (display()) XFetchName(dpy, (Window)hwnd, &name);
    n = copy(name, text, max);
    if (name) XFree(name);
    return n;
}

/* The window's class (WM_CLASS), empty where unset; returns its length. */
int GetClassNameA(int hwnd, char *text, int max) {
    XClassHint hint = { NULL, NULL };
    int n;
    if (display()) XGetClassHint(dpy, (Window)hwnd, &hint);
    n = copy(hint.res_class, text, max);
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    return n;
}

/* The process id from _NET_WM_PID, 0 where the window carries none; there is no thread id (0). */
int GetWindowThreadProcessId(int hwnd, int *pid) {
    Atom type;
    int format;
    unsigned long items, after;
    unsigned char *data = NULL;
    *pid = 0;
    if (display() && XGetWindowProperty(dpy, (Window)hwnd, XInternAtom(dpy, "_NET_WM_PID", False), 0, 1, False,
                                        XA_CARDINAL, &type, &format, &items, &after, &data) == Success && data) {
        if (items) *pid = (int)*(unsigned long *)data;
        XFree(data);
    }
    return 0;
}
