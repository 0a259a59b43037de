/* Stand-in for Windows' user32.dll and kernel32.dll: a small native library over X11 (Xlib and the
   Shape extension), with only the members that Fix Wnd's jobs reach. A window handle is an X window id.
   Built as libuser32.so; libuser32.dll.so and libkernel32.dll.so are links to it, so its state is one. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <X11/extensions/shape.h>
#include <unistd.h>

typedef struct { int x, y; } POINT;
typedef struct { int left, top, right, bottom; } RECT;

#define GWL_EXSTYLE (-20)
#define WS_EX_TOPMOST 0x8
#define WS_EX_TRANSPARENT 0x20
#define HWND_TOPMOST (-1)
#define HWND_NOTOPMOST (-2)
#define SWP_NOSIZE 0x1
#define SWP_NOMOVE 0x2
#define LWA_ALPHA 0x2

static Display *dpy;
static int failed;
static int (*previous)(Display *, XErrorEvent *);

static int note_error(Display *d, XErrorEvent *e) { failed = 1; return 0; }

/* X's error handler is process-wide and Mono's WinForms has its own: ours stands in only during a call. */
static Display *begin(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    failed = 0;
    previous = XSetErrorHandler(note_error);
    return dpy;
}

static int end(int result)
{
    XSync(dpy, False);
    XSetErrorHandler(previous);
    return failed ? 0 : result;
}

static Window window(int hwnd) { return (Window)(unsigned int)hwnd; }
static Atom atom(const char *name) { return XInternAtom(dpy, name, False); }

/* The extended style of a window lives on the window itself, where every caller sees it. */
static int get_style(Window w)
{
    Atom type; int format; unsigned long count, left; unsigned char *data = NULL; int style = 0;
    if (XGetWindowProperty(dpy, w, atom("_WIN32_EXSTYLE"), 0, 1, False, XA_CARDINAL, &type, &format,
                           &count, &left, &data) == Success && data) {
        if (count) style = (int)*(long *)data;
        XFree(data);
    }
    return style;
}

static void set_style(Window w, int style)
{
    long value = style;
    XChangeProperty(dpy, w, atom("_WIN32_EXSTYLE"), XA_CARDINAL, 32, PropModeReplace, (unsigned char *)&value, 1);
}

static void set_above(Window w, int on)
{
    Atom state = atom("_NET_WM_STATE"), above = atom("_NET_WM_STATE_ABOVE"), type, kept[33];
    int format, n = 0; unsigned long count, left, i; unsigned char *data = NULL;
    if (XGetWindowProperty(dpy, w, state, 0, 32, False, XA_ATOM, &type, &format, &count, &left, &data) == Success && data) {
        for (i = 0; i < count; i++)
            if (((Atom *)data)[i] != above) kept[n++] = ((Atom *)data)[i];
        XFree(data);
    }
    if (on) kept[n++] = above;
    XChangeProperty(dpy, w, state, XA_ATOM, 32, PropModeReplace, (unsigned char *)kept, n);
    if (on) XRaiseWindow(dpy, w);
    set_style(w, on ? get_style(w) | WS_EX_TOPMOST : get_style(w) & ~WS_EX_TOPMOST);
}

int GetCursorPos(POINT *p)
{
    Window root, child; int wx, wy; unsigned int mask;
    Display *d = begin();
    int ok = XQueryPointer(d, DefaultRootWindow(d), &root, &child, &p->x, &p->y, &wx, &wy, &mask);
    return end(ok);
}

int WindowFromPoint(int x, int y)
{
    Window child = 0; int cx, cy;
    Display *d = begin();
    XTranslateCoordinates(d, DefaultRootWindow(d), DefaultRootWindow(d), x, y, &cx, &cy, &child);
    return end((int)child);
}

int GetWindowTextA(int hwnd, char *text, int cch)
{
    char *name = NULL; int n = 0;
    Display *d = begin();
    if (XFetchName(d, window(hwnd), &name) && name) {
        while (n < cch - 1 && name[n]) { text[n] = name[n]; n++; }
        XFree(name);
    }
    if (cch > 0) text[n] = 0;
    return end(n);
}

short GetAsyncKeyState(int vKey)
{
    Window root, child; int x, y, wx, wy; unsigned int mask = 0;
    Display *d = begin();
    XQueryPointer(d, DefaultRootWindow(d), &root, &child, &x, &y, &wx, &wy, &mask);
    end(0);
    if ((vKey == 1 && (mask & Button1Mask)) || (vKey == 16 && (mask & ShiftMask))) return (short)0x8000;
    return 0;
}

int IsWindow(int hwnd)
{
    XWindowAttributes a;
    Display *d = begin();
    return end(XGetWindowAttributes(d, window(hwnd), &a) != 0);
}

int GetWindowRect(int hwnd, RECT *r)
{
    XWindowAttributes a; Window child; int x = 0, y = 0;
    Display *d = begin();
    int ok = XGetWindowAttributes(d, window(hwnd), &a) &&
             XTranslateCoordinates(d, window(hwnd), DefaultRootWindow(d), 0, 0, &x, &y, &child);
    if (ok) {
        r->left = x - a.border_width; r->top = y - a.border_width;
        r->right = x + a.width + a.border_width; r->bottom = y + a.height + a.border_width;
    }
    return end(ok);
}

int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    XWindowAttributes a;
    Display *d = begin();
    Window w = window(hwnd);
    if (after == HWND_TOPMOST || after == HWND_NOTOPMOST) set_above(w, after == HWND_TOPMOST);
    if (!(flags & SWP_NOMOVE)) XMoveWindow(d, w, x, y);
    if (!(flags & SWP_NOSIZE) && XGetWindowAttributes(d, w, &a))
        XResizeWindow(d, w, cx - 2 * a.border_width, cy - 2 * a.border_width);
    return end(1);
}

int GetWindowLongA(int hwnd, int index)
{
    begin();
    return end(index == GWL_EXSTYLE ? get_style(window(hwnd)) : 0);
}

/* WS_EX_TRANSPARENT makes the window click-through: an empty input shape; cleared, the shape is reset. */
int SetWindowLongA(int hwnd, int index, int value)
{
    Display *d = begin();
    Window w = window(hwnd);
    int old = 0;
    if (index == GWL_EXSTYLE) {
        old = get_style(w);
        set_style(w, value);
        if (value & WS_EX_TRANSPARENT)
            XShapeCombineRectangles(d, w, ShapeInput, 0, 0, NULL, 0, ShapeSet, Unsorted);
        else if (old & WS_EX_TRANSPARENT)
            XShapeCombineMask(d, w, ShapeInput, 0, 0, None, ShapeSet);
    }
    return end(old);
}

int SetLayeredWindowAttributes(int hwnd, int crKey, unsigned char alpha, int flags)
{
    unsigned long opacity = alpha * 0x01010101UL;
    Display *d = begin();
    if (flags & LWA_ALPHA)
        XChangeProperty(d, window(hwnd), atom("_NET_WM_WINDOW_OPACITY"), XA_CARDINAL, 32, PropModeReplace,
                        (unsigned char *)&opacity, 1);
    return end(1);
}

void Sleep(int milliseconds) { usleep(milliseconds * 1000); }
