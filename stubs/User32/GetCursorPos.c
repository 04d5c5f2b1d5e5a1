/* Stands in for user32's GetCursorPos: the mouse pointer's position on the X display, in
   screen pixels. Returns 1 on success, 0 when there is no display or the pointer is on
   another screen. */
#include <X11/Xlib.h>

typedef struct { int x; int y; } POINTAPI;

int GetCursorPos(POINTAPI *lpPoint)
{
    static Display *display;
    Window root, child;
    int rootX, rootY, winX, winY;
    unsigned int mask;

    if (display == NULL)
        display = XOpenDisplay(NULL);
    if (display == NULL)
        return 0;
    if (!XQueryPointer(display, DefaultRootWindow(display), &root, &child,
                       &rootX, &rootY, &winX, &winY, &mask))
        return 0;
    lpPoint->x = rootX;
    lpPoint->y = rootY;
    return 1;
}
