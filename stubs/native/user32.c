/* Stand-in for user32.dll's FindWindowA on X11: looks for a window with exactly that title on
   the current display (walking the whole window tree, so window-manager frames are passed
   through) and returns its id, or 0. A null class name matches any class. */
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

static Window find(Display *d, Window w, const char *cls, const char *title)
{
    char *name = NULL;
    Window root, parent, *kids = NULL, found = 0;
    unsigned int n, i;
    if (XFetchName(d, w, &name) && name) {
        int match = strcmp(name, title) == 0;
        XFree(name);
        if (match && cls) {
            XClassHint hint;
            match = 0;
            if (XGetClassHint(d, w, &hint)) {
                match = strcmp(hint.res_class, cls) == 0;
                XFree(hint.res_name);
                XFree(hint.res_class);
            }
        }
        if (match) return w;
    }
    if (!XQueryTree(d, w, &root, &parent, &kids, &n)) return 0;
    for (i = 0; i < n && !found; i++) found = find(d, kids[i], cls, title);
    if (kids) XFree(kids);
    return found;
}

int FindWindowA(const char *className, const char *windowName)
{
    Display *d;
    Window w;
    if (!windowName || !(d = XOpenDisplay(NULL))) return 0;
    w = find(d, DefaultRootWindow(d), className, windowName);
    XCloseDisplay(d);
    return (int)w;
}
