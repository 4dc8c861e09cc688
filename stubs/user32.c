/* Stand-in for the Windows calls that TextHK makes and that Mono can't serve: user32's
 * SetClipboardViewer and ChangeClipboardChain, and gdi32's GetDeviceCaps (src/App.config maps
 * "gdi32" here). Built as libuser32.so beside TextHK.exe. Clipboard changes are watched through
 * XFixes and posted to the viewer as WM_DRAWCLIPBOARD, the way Mono's Windows Forms posts its
 * own messages. */
#include <X11/Xlibint.h>
#include <X11/extensions/Xfixes.h>
#include <pthread.h>
#include <stdint.h>

#define WM_DRAWCLIPBOARD 0x308
#define VERTRES 10
#define DESKTOPVERTRES 117

static volatile Window viewer;

static void *watch_clipboard(void *unused)
{
    Display *dpy = XOpenDisplay(NULL);
    int event_base, error_base;
    XEvent ev;
    (void)unused;
    if (dpy == NULL || !XFixesQueryExtension(dpy, &event_base, &error_base))
        return NULL;
    XFixesSelectSelectionInput(dpy, DefaultRootWindow(dpy), XInternAtom(dpy, "CLIPBOARD", False),
                               XFixesSetSelectionOwnerNotifyMask);
    for (;;) {
        XNextEvent(dpy, &ev);
        if (ev.type != event_base + XFixesSelectionNotify)
            continue;
        Window owner = ((XFixesSelectionNotifyEvent *)&ev)->owner;
        Window to = viewer;
        if (to == 0 || owner == None)
            continue;
        /* The viewer's own SetText: its windows share the viewer's resource base. */
        if ((owner & ~dpy->resource_mask) == (to & ~dpy->resource_mask))
            continue;
        XEvent msg = {0};
        msg.xclient.type = ClientMessage;
        msg.xclient.window = to;
        msg.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
        msg.xclient.format = 32;
        msg.xclient.data.l[0] = (long)to;
        msg.xclient.data.l[1] = WM_DRAWCLIPBOARD;
        XSendEvent(dpy, to, False, NoEventMask, &msg);
        XFlush(dpy);
    }
}

static void start_watcher(void)
{
    pthread_t watcher;
    pthread_create(&watcher, NULL, watch_clipboard, NULL);
}

intptr_t SetClipboardViewer(intptr_t hwnd)
{
    static pthread_once_t once = PTHREAD_ONCE_INIT;
    intptr_t previous = (intptr_t)viewer;
    viewer = (Window)hwnd;
    pthread_once(&once, start_watcher);
    return previous;
}

int ChangeClipboardChain(intptr_t hwnd, intptr_t next)
{
    if ((Window)hwnd == viewer)
        viewer = (Window)next;
    return 1;
}

int GetDeviceCaps(int hdc, int index)
{
    Display *dpy = XOpenDisplay(NULL);
    int height = 0;
    (void)hdc;
    if (dpy == NULL)
        return 0;
    if (index == VERTRES || index == DESKTOPVERTRES)
        height = DisplayHeight(dpy, DefaultScreen(dpy));
    XCloseDisplay(dpy);
    return height;
}
