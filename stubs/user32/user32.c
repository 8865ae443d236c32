/* Stand-in for Windows' user32.dll over Xlib: the four calls ShowReminders makes.
 * Built as libuser32.dll.so, which Mono loads for user32.dll from the calling assembly's folder. */
#include <X11/Xlib.h>
#include <stdint.h>
#include <string.h>

#define SW_RESTORE 9

static Display *display(void)
{
    static Display *dpy;
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    return dpy;
}

static Window find_named(Display *dpy, Window w, const char *name)
{
    Window root, parent, *children, found = 0;
    unsigned int n;
    char *title = NULL;

    /* A named window that doesn't match is passed over with its controls, as Windows looks only
     * at top-level windows; unnamed ones (a window manager's frames) are looked into. */
    if (XFetchName(dpy, w, &title) && title) {
        int same = strcmp(title, name) == 0;
        XFree(title);
        return same ? w : 0;
    }
    if (!XQueryTree(dpy, w, &root, &parent, &children, &n))
        return 0;
    for (unsigned int i = 0; i < n && !found; i++)
        found = find_named(dpy, children[i], name);
    if (children)
        XFree(children);
    return found;
}

/* The window's ancestor just below the root: what the stacking order holds. */
static Window top_level(Display *dpy, Window w)
{
    Window root, parent, *children;
    unsigned int n;

    while (XQueryTree(dpy, w, &root, &parent, &children, &n)) {
        if (children)
            XFree(children);
        if (parent == root || parent == 0)
            break;
        w = parent;
    }
    return w;
}

/* Whether the window is w or lies below it. */
static int holds(Display *dpy, Window w, Window target)
{
    Window root, parent, *children;
    unsigned int n;
    int found = w == target;

    if (!found && XQueryTree(dpy, w, &root, &parent, &children, &n)) {
        for (unsigned int i = 0; i < n && !found; i++)
            found = holds(dpy, children[i], target);
        if (children)
            XFree(children);
    }
    return found;
}

/* A handle whose window is destroyed is no window: the calls below return 0 for it, as on Windows. */
int IsWindow(intptr_t hwnd)
{
    Display *dpy = display();
    return dpy && hwnd && holds(dpy, DefaultRootWindow(dpy), (Window)hwnd);
}

/* The class name is ignored: X windows have none that Windows would know. */
intptr_t FindWindow(const char *class_name, const char *window_name)
{
    Display *dpy = display();
    (void)class_name;
    if (!dpy || !window_name)
        return 0;
    return (intptr_t)find_named(dpy, DefaultRootWindow(dpy), window_name);
}

/* Only the z-order: HWND_TOPMOST raises the window above the others; position and size stay.
 * XSync returns once the X server has done it, so whoever looks next sees the new order. */
int SetWindowPos(intptr_t hwnd, intptr_t insert_after, int x, int y, int cx, int cy, unsigned int flags)
{
    Display *dpy = display();
    (void)x; (void)y; (void)cx; (void)cy; (void)flags;
    if (!IsWindow(hwnd))
        return 0;
    if (insert_after == -1)
        XRaiseWindow(dpy, top_level(dpy, (Window)hwnd));
    XSync(dpy, False);
    return 1;
}

int ShowWindow(intptr_t hwnd, int cmd)
{
    Display *dpy = display();
    if (!IsWindow(hwnd))
        return 0;
    if (cmd == SW_RESTORE)
        XMapRaised(dpy, top_level(dpy, (Window)hwnd));
    XSync(dpy, False);
    return 1;
}
