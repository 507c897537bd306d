/*
 * Stand-in for Windows' user32.dll, which this machine lacks: only GetForegroundWindow, which the
 * add-in declares. It answers the X window that has the input focus, and 0 where there is no
 * display.
 */
#include <X11/Xlib.h>

int GetForegroundWindow(void)
{
    Display *display = XOpenDisplay(NULL);
    Window focus = None;
    int revert;

    if (display == NULL)
        return 0;
    XGetInputFocus(display, &focus, &revert);
    XCloseDisplay(display);
    return (int)focus;
}
