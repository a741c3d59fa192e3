/* Stand-in for the parts of user32.dll that the program calls, which can't be had here.
   Built as libuser32.so (Lib "user32", "user32.dll") and as User32.Dll (Lib "User32.Dll").
   SystemParametersInfo reports the wallpaper it is given on standard output; there is no desktop to
   set it on. SendMessageA's broadcast has nobody to reach. GetForegroundWindow gives the top-level
   X window that has the keyboard focus (under PointerRoot, as with no window manager, the one under
   the pointer; the root window where there is none), GetWindowText that window's name. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <stdio.h>
#include <stdint.h>
#include <string.h>

#define SPI_SETDESKWALLPAPER 0x14

int SystemParametersInfo(int action, int param, const char *value, int winini)
{
    if (action == SPI_SETDESKWALLPAPER)
        printf("SystemParametersInfo: wallpaper %s\n", value);
    fflush(stdout);
    return 1;
}

intptr_t SendMessageA(intptr_t hwnd, unsigned int message, intptr_t wparam, intptr_t lparam)
{
    return 0;
}

static int ignore_error(Display *display, XErrorEvent *error)
{
    return 0;
}

int GetForegroundWindow(void)
{
    Display *display = XOpenDisplay(NULL);
    if (!display)
        return 0;
    Window root = DefaultRootWindow(display), window, parent, *children, child;
    int revert, x, y;
    unsigned int count, mask;
    XErrorHandler previous = XSetErrorHandler(ignore_error);
    XGetInputFocus(display, &window, &revert);
    if (window == PointerRoot || window == None)
        window = XQueryPointer(display, root, &parent, &child, &x, &y, &x, &y, &mask) && child ? child : root;
    while (window != root && XQueryTree(display, window, &root, &parent, &children, &count)) {
        if (children)
            XFree(children);
        if (parent == root)
            break;
        window = parent;
    }
    XSync(display, False);
    XSetErrorHandler(previous);
    XCloseDisplay(display);
    return (int)window;
}

void GetWindowText(int h, char *text, int size)
{
    text[0] = 0;
    Display *display = XOpenDisplay(NULL);
    if (!display)
        return;
    XErrorHandler previous = XSetErrorHandler(ignore_error);
    Atom type;
    int format;
    unsigned long length, after;
    unsigned char *name = NULL;
    XGetWindowProperty(display, (Window)h, XInternAtom(display, "_NET_WM_NAME", False), 0, size, False,
                       AnyPropertyType, &type, &format, &length, &after, &name);
    if (!name)
        XGetWindowProperty(display, (Window)h, XA_WM_NAME, 0, size, False, AnyPropertyType, &type, &format,
                           &length, &after, &name);
    if (name) {
        snprintf(text, size, "%s", (char *)name);
        XFree(name);
    }
    XSync(display, False);
    XSetErrorHandler(previous);
    XCloseDisplay(display);
}
