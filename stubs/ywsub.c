/*
 * Stand-in for YapWall's hook helpers ywSub32.exe and ywSub64.exe (one program under both
 * names). Its one argument is the overlay's window handle in decimal. Until that window is gone
 * or SIGTERM comes, it posts __RWM_SHELL_WINDOWACTIVATED__ to the window each time another window
 * takes the input focus, and __RWM_CWRET_SETTINGCHANGE__ each time the current user's registry
 * keys Control Panel\Desktop or Control Panel\Colors change (Mono keeps them under
 * ~/.mono/registry). Exits with 0xFE when the argument is missing or names no window, and with
 * 0xFF when the display can't be opened.
 */
#include <X11/Xlib.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define EXIT_CODE_CREATE 0xFF
#define EXIT_CODE_CMDLINE 0xFE

unsigned int RegisterWindowMessage(const char *name);
int PostMessage(Window hwnd, unsigned int msg, long wparam, long lparam);
Window GetForegroundWindow(void);

static const char *const keys[] = { "control panel/desktop", "control panel/colors" };
static volatile sig_atomic_t stopping;

static void on_term(int sig)
{
    (void)sig;
    stopping = 1;
}

static int no_error(Display *d, XErrorEvent *e)
{
    (void)d; (void)e;
    return 0;
}

static int window_exists(Display *d, Window w)
{
    XWindowAttributes a;

    return w != 0 && XGetWindowAttributes(d, w, &a) != 0;
}

/* The modification times and sizes of the registry files behind the keys. */
static void read_stamp(struct stat st[2])
{
    char path[4096];
    const char *home = getenv("HOME");
    int i;

    memset(st, 0, 2 * sizeof *st);
    for (i = 0; i < 2; i++) {
        snprintf(path, sizeof path, "%s/.mono/registry/CurrentUser/%s/values.xml",
                 home ? home : "", keys[i]);
        if (stat(path, &st[i]) != 0)
            memset(&st[i], 0, sizeof st[i]);
    }
}

static int stamp_changed(const struct stat a[2], const struct stat b[2])
{
    int i;

    for (i = 0; i < 2; i++)
        if (a[i].st_mtim.tv_sec != b[i].st_mtim.tv_sec || a[i].st_mtim.tv_nsec != b[i].st_mtim.tv_nsec
            || a[i].st_size != b[i].st_size || a[i].st_ino != b[i].st_ino)
            return 1;
    return 0;
}

int main(int argc, char **argv)
{
    unsigned int activated = RegisterWindowMessage("__RWM_SHELL_WINDOWACTIVATED__");
    unsigned int setting_change = RegisterWindowMessage("__RWM_CWRET_SETTINGCHANGE__");
    struct stat last_stamp[2], stamp[2];
    Window hwnd, focus, last_focus;
    char *end = NULL;
    Display *d;

    if (argc < 2)
        return EXIT_CODE_CMDLINE;
    d = XOpenDisplay(NULL);
    if (!d)
        return EXIT_CODE_CREATE;
    XSetErrorHandler(no_error);
    hwnd = strtoul(argv[1], &end, 10);
    if (*end || !window_exists(d, hwnd))
        return EXIT_CODE_CMDLINE;

    signal(SIGTERM, on_term);
    last_focus = GetForegroundWindow();
    read_stamp(last_stamp);
    while (!stopping && window_exists(d, hwnd)) {
        usleep(100000);
        focus = GetForegroundWindow();
        if (focus != last_focus) {
            last_focus = focus;
            PostMessage(hwnd, activated, 0, 0);
        }
        read_stamp(stamp);
        if (stamp_changed(stamp, last_stamp)) {
            memcpy(last_stamp, stamp, sizeof stamp);
            PostMessage(hwnd, setting_change, 0, 0);
        }
    }
    XCloseDisplay(d);
    return 0;
}
