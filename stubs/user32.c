/* Stand-in for Windows' user32, over the X display named by DISPLAY (libX11).
 * Holds only the calls that PopUpCloser.ClosePopUps makes: GetDesktopWindow, GetWindow,
 * GetWindowTextA and SendMessageA. Window handles are X window ids.
 * Build: gcc -shared -fPIC -o stubs/libuser32.so stubs/user32.c -lX11 */
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

#define GW_HWNDNEXT 2
#define GW_CHILD 5
#define WM_CLOSE 0x10

static Display *display;

/* A window that vanished between two calls gives an X error: ignore it. */
static int ignore_error(Display *d, XErrorEvent *e) { return 0; }

static Display *get_display(void)
{
    if (!display) {
        XSetErrorHandler(ignore_error);
        display = XOpenDisplay(NULL);
    }
    return display;
}

int GetDesktopWindow(void)
{
    Display *d = get_display();
    return d ? (int)DefaultRootWindow(d) : 0;
}

/* GW_CHILD: the topmost child of hwnd; GW_HWNDNEXT: the sibling just below hwnd. */
int GetWindow(int hwnd, int cmd)
{
    Display *d = get_display();
    Window root, parent, *children = NULL, found = 0;
    unsigned int n, i;

    if (!d || (cmd != GW_CHILD && cmd != GW_HWNDNEXT)) return 0;
    if (cmd == GW_HWNDNEXT) {
        if (!XQueryTree(d, (Window)hwnd, &root, &parent, &children, &n)) return 0;
        if (children) XFree(children);
        children = NULL;
    } else {
        parent = (Window)hwnd;
    }
    if (!XQueryTree(d, parent, &root, &parent, &children, &n)) return 0;
    /* XQueryTree lists children bottom first */
    if (cmd == GW_CHILD) {
        if (n > 0) found = children[n - 1];
    } else {
        for (i = 1; i < n; i++)
            if (children[i] == (Window)hwnd) { found = children[i - 1]; break; }
    }
    if (children) XFree(children);
    return (int)found;
}

int GetWindowTextA(int hwnd, char *text, int cch)
{
    Display *d = get_display();
    char *name = NULL;
    int len = 0;

    if (!d || cch <= 0) return 0;
    if (XFetchName(d, (Window)hwnd, &name) && name) {
        len = (int)strlen(name);
        if (len > cch - 1) len = cch - 1;
        memcpy(text, name, len);
        XFree(name);
    }
    text[len] = '\0';
    return len;
}

int SendMessageA(int hwnd, int msg, int wparam, int *lparam)
{
    Display *d = get_display();
    XEvent ev;

    if (!d || msg != WM_CLOSE) return 0;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = (Window)hwnd;
    ev.xclient.message_type = XInternAtom(d, "WM_PROTOCOLS", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = XInternAtom(d, "WM_DELETE_WINDOW", False);
    ev.xclient.data.l[1] = CurrentTime;
    XSendEvent(d, (Window)hwnd, False, NoEventMask, &ev);
    XFlush(d);
    return 0;
}
