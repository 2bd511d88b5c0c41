/*
 * Stand-in for Windows' user32.dll (libuser32.so, which Mono loads for DllImport "user32.dll").
 * Only the functions that YapWall calls, doing their work on the X display that Mono's Windows
 * Forms draws on, where a form's Handle is its X window id. A message is posted to a window as
 * the ClientMessage that Mono's Windows Forms hands to that window's WndProc.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/Xatom.h>
#include <X11/keysym.h>
#include <pthread.h>
#include <poll.h>
#include <string.h>

#define WM_HOTKEY 0x312
#define MOD_ALT 0x1
#define MOD_CONTROL 0x2
#define MOD_SHIFT 0x4
#define MOD_WIN 0x8
#define LWA_ALPHA 0x2
#define MAX_HOTKEYS 16
#define HOTKEY_MASK (ShiftMask | ControlMask | Mod1Mask | Mod4Mask)

static Display *dpy;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_t hotkey_thread;
static int x_error;

static struct {
    Window hwnd;
    int id;
    KeyCode keycode;
    unsigned int mods;
    unsigned int vk;
    unsigned int winmods;
} hotkeys[MAX_HOTKEYS];

/* Locks the display, opening it on first use. NULL (unlocked) when there is none. */
static Display *begin(void)
{
    pthread_mutex_lock(&lock);
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    if (!dpy)
        pthread_mutex_unlock(&lock);
    return dpy;
}

static void end(void)
{
    XFlush(dpy);
    pthread_mutex_unlock(&lock);
}

static int trap(Display *d, XErrorEvent *e)
{
    (void)d;
    x_error = e->error_code;
    return 0;
}

/* Runs the requests made since trap_begin, and tells whether any of them failed. */
static XErrorHandler trap_begin(void)
{
    XSync(dpy, False);
    x_error = 0;
    return XSetErrorHandler(trap);
}

static int trap_end(XErrorHandler old)
{
    XSync(dpy, False);
    XSetErrorHandler(old);
    return x_error;
}

/* The child of the root window that holds w. */
static Window toplevel(Window w)
{
    Window root, parent, *children;
    unsigned int n;

    for (;;) {
        if (!XQueryTree(dpy, w, &root, &parent, &children, &n))
            return 0;
        if (children)
            XFree(children);
        if (parent == root || parent == 0)
            return w;
        w = parent;
    }
}

static int class_name(Window w, char *buf, int size)
{
    XClassHint hint;
    int len = 0;

    if (size <= 0 || !XGetClassHint(dpy, w, &hint))
        return 0;
    if (hint.res_class) {
        len = (int)strlen(hint.res_class);
        if (len > size - 1)
            len = size - 1;
        memcpy(buf, hint.res_class, len);
        buf[len] = 0;
    }
    XFree(hint.res_name);
    XFree(hint.res_class);
    return len;
}

static int post(Window hwnd, unsigned int msg, long wparam, long lparam)
{
    XEvent e;

    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = hwnd;
    e.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    e.xclient.format = 32;
    e.xclient.data.l[0] = (long)hwnd;
    e.xclient.data.l[1] = msg;
    e.xclient.data.l[2] = wparam;
    e.xclient.data.l[3] = lparam;
    return XSendEvent(dpy, hwnd, False, 0, &e) != 0;
}

unsigned int RegisterWindowMessage(const char *name)
{
    unsigned int h = 2166136261u;

    while (*name)
        h = (h ^ (unsigned char)*name++) * 16777619u;
    return 0xC000 + h % 0x4000;
}

int PostMessage(Window hwnd, unsigned int msg, long wparam, long lparam)
{
    XErrorHandler old;
    int ok;

    if (!begin())
        return 0;
    old = trap_begin();
    ok = post(hwnd, msg, wparam, lparam);
    ok = !trap_end(old) && ok;
    end();
    return ok;
}

/* Reads the grabbed key presses and posts WM_HOTKEY for each registered combination. */
static void *hotkey_loop(void *unused)
{
    struct pollfd fd = { ConnectionNumber(dpy), POLLIN, 0 };
    XEvent e;
    int i;

    (void)unused;
    for (;;) {
        poll(&fd, 1, 100);
        pthread_mutex_lock(&lock);
        while (XPending(dpy)) {
            XNextEvent(dpy, &e);
            if (e.type != KeyPress)
                continue;
            for (i = 0; i < MAX_HOTKEYS; i++)
                if (hotkeys[i].hwnd && hotkeys[i].keycode == e.xkey.keycode
                    && hotkeys[i].mods == (e.xkey.state & HOTKEY_MASK))
                    post(hotkeys[i].hwnd, WM_HOTKEY, hotkeys[i].id,
                         (long)(hotkeys[i].vk << 16 | hotkeys[i].winmods));
        }
        XFlush(dpy);
        pthread_mutex_unlock(&lock);
    }
    return NULL;
}

/* The key is grabbed with and without Caps Lock and Num Lock, which Windows ignores. */
static void grab(KeyCode keycode, unsigned int mods, int on)
{
    static const unsigned int locks[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };
    Window root = DefaultRootWindow(dpy);
    int i;

    for (i = 0; i < 4; i++) {
        if (on)
            XGrabKey(dpy, keycode, mods | locks[i], root, False, GrabModeAsync, GrabModeAsync);
        else
            XUngrabKey(dpy, keycode, mods | locks[i], root);
    }
}

int RegisterHotKey(Window hwnd, int id, unsigned int modifiers, unsigned int vk)
{
    KeySym sym = NoSymbol;
    KeyCode keycode;
    XErrorHandler old;
    unsigned int mods = 0;
    int i, slot = -1;

    if (vk >= '0' && vk <= '9')
        sym = XK_0 + (vk - '0');
    else if (vk >= 'A' && vk <= 'Z')
        sym = XK_a + (vk - 'A');
    else if (vk >= 0x70 && vk <= 0x87)
        sym = XK_F1 + (vk - 0x70);
    if (modifiers & MOD_ALT)
        mods |= Mod1Mask;
    if (modifiers & MOD_CONTROL)
        mods |= ControlMask;
    if (modifiers & MOD_SHIFT)
        mods |= ShiftMask;
    if (modifiers & MOD_WIN)
        mods |= Mod4Mask;

    if (sym == NoSymbol || !begin())
        return 0;
    keycode = XKeysymToKeycode(dpy, sym);
    for (i = 0; i < MAX_HOTKEYS; i++) {
        if (hotkeys[i].hwnd && hotkeys[i].keycode == keycode && hotkeys[i].mods == mods)
            keycode = 0;
        if (!hotkeys[i].hwnd && slot < 0)
            slot = i;
    }
    if (!keycode || slot < 0) {
        end();
        return 0;
    }
    old = trap_begin();
    grab(keycode, mods, 1);
    if (trap_end(old)) {
        grab(keycode, mods, 0);
        end();
        return 0;
    }
    hotkeys[slot].hwnd = hwnd;
    hotkeys[slot].id = id;
    hotkeys[slot].keycode = keycode;
    hotkeys[slot].mods = mods;
    hotkeys[slot].vk = vk;
    hotkeys[slot].winmods = modifiers;
    if (!hotkey_thread)
        pthread_create(&hotkey_thread, NULL, hotkey_loop, NULL);
    end();
    return 1;
}

int UnregisterHotKey(Window hwnd, int id)
{
    int i, found = 0;

    if (!begin())
        return 0;
    for (i = 0; i < MAX_HOTKEYS; i++) {
        if (hotkeys[i].hwnd == hwnd && hotkeys[i].id == id) {
            grab(hotkeys[i].keycode, hotkeys[i].mods, 0);
            hotkeys[i].hwnd = 0;
            found = 1;
        }
    }
    end();
    return found;
}

Window GetForegroundWindow(void)
{
    XErrorHandler old;
    Window focus, top = 0;
    int revert;

    if (!begin())
        return 0;
    old = trap_begin();
    XGetInputFocus(dpy, &focus, &revert);
    if (focus != None && focus != PointerRoot)
        top = toplevel(focus);
    if (trap_end(old))
        top = 0;
    end();
    return top;
}

int GetClassName(Window hwnd, char *buf, int size)
{
    XErrorHandler old;
    int len;

    if (!begin())
        return 0;
    old = trap_begin();
    len = class_name(hwnd, buf, size);
    if (trap_end(old))
        len = 0;
    end();
    return len;
}

Window FindWindowEx(Window parent, Window after, const char *cls, const char *title)
{
    XErrorHandler old;
    Window root, up, *children = NULL, found = 0;
    unsigned int n, i = 0;
    char name[256];

    (void)title;
    if (!begin())
        return 0;
    old = trap_begin();
    if (!parent)
        parent = DefaultRootWindow(dpy);
    if (XQueryTree(dpy, parent, &root, &up, &children, &n)) {
        if (after)
            while (i < n && children[i++] != after)
                ;
        for (; i < n && !found; i++)
            if (class_name(children[i], name, sizeof name) && strcmp(name, cls) == 0)
                found = children[i];
    }
    if (children)
        XFree(children);
    trap_end(old);
    end();
    return found;
}

int SetWindowPos(Window hwnd, Window after, int x, int y, int cx, int cy, unsigned int flags)
{
    XErrorHandler old;
    XWindowChanges changes;
    Window top;
    int failed;

    (void)x; (void)y; (void)cx; (void)cy; (void)flags;
    if (!begin())
        return 0;
    old = trap_begin();
    top = toplevel(hwnd);
    if (!after) {
        XRaiseWindow(dpy, top);
    } else {
        changes.sibling = toplevel(after);
        changes.stack_mode = Below;
        XReconfigureWMWindow(dpy, top, DefaultScreen(dpy), CWSibling | CWStackMode, &changes);
    }
    failed = trap_end(old);
    end();
    return !failed;
}

int SetLayeredWindowAttributes(Window hwnd, unsigned int key, unsigned char alpha, unsigned int flags)
{
    XErrorHandler old;
    unsigned long opacity = (unsigned long)alpha * 0xFFFFFFFFul / 255;
    int failed;

    (void)key;
    if (!(flags & LWA_ALPHA) || !begin())
        return 0;
    old = trap_begin();
    XChangeProperty(dpy, toplevel(hwnd), XInternAtom(dpy, "_NET_WM_WINDOW_OPACITY", False),
                    XA_CARDINAL, 32, PropModeReplace, (unsigned char *)&opacity, 1);
    failed = trap_end(old);
    end();
    return !failed;
}
