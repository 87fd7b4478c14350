/* Stand-in for the part of Windows' user32.dll that this program and the printer-library
 * stand-in use, for Mono on Linux, which has no user32.dll.
 * RegisterWindowMessageA: the same id for the same string in every process, from a hash of the
 * string, inside the range &HC000..&HFFFF that Windows gives registered messages.
 * PostMessageA: posts a window message the way Mono's X11 Windows Forms driver reads one, as an
 * X ClientMessage of type _SWF_PostMessageAtom; HWND_BROADCAST posts to every window of this
 * process (never to other processes' windows: a pointer in lParam means nothing there). */
#include <stdint.h>
#include <pthread.h>
#include <unistd.h>
#include <X11/Xlib.h>
#include <X11/extensions/XRes.h>

#define HWND_BROADCAST 0xFFFF

uint32_t RegisterWindowMessageA(const char *name)
{
    uint32_t hash = 2166136261u; /* FNV-1a */
    for (; name && *name; name++)
        hash = (hash ^ (unsigned char)*name) * 16777619u;
    return 0xC000 + hash % 0x4000;
}

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *display;

static void post(Window window, XEvent *event)
{
    event->xclient.window = window;
    event->xclient.data.l[0] = window;
    XSendEvent(display, window, False, 0, event);
}

/* Posts to each window below this one whose id lies in one of this process's clients' ranges. */
static void post_below(Window parent, XResClient *mine, int count, XEvent *event)
{
    Window root, up, *children;
    unsigned int n, i;
    int c;
    if (!XQueryTree(display, parent, &root, &up, &children, &n))
        return;
    for (i = 0; i < n; i++) {
        for (c = 0; c < count; c++)
            if ((children[i] & ~mine[c].resource_mask) == mine[c].resource_base)
                post(children[i], event);
        post_below(children[i], mine, count, event);
    }
    if (children)
        XFree(children);
}

int PostMessageA(uintptr_t hwnd, uint32_t msg, uintptr_t wparam, intptr_t lparam)
{
    XEvent event = {0};
    pthread_mutex_lock(&lock);
    if (!display)
        display = XOpenDisplay(NULL);
    if (!display) {
        pthread_mutex_unlock(&lock);
        return 0;
    }
    event.xclient.type = ClientMessage;
    event.xclient.format = 32;
    event.xclient.message_type = XInternAtom(display, "_SWF_PostMessageAtom", False);
    event.xclient.data.l[1] = msg;
    event.xclient.data.l[2] = wparam;
    event.xclient.data.l[3] = lparam;
    if (hwnd != HWND_BROADCAST) {
        post(hwnd, &event);
    } else {
        XResClientIdSpec all = {None, XRES_CLIENT_ID_PID_MASK};
        XResClientIdValue *ids = NULL;
        XResClient *clients = NULL;
        long nids = 0, i;
        int nclients = 0, c, count = 0;
        if (XResQueryClientIds(display, 1, &all, &nids, &ids) == Success && XResQueryClients(display, &nclients, &clients)) {
            /* keep, in place, the clients that belong to this process */
            for (c = 0; c < nclients; c++)
                for (i = 0; i < nids; i++)
                    if (XResGetClientPid(&ids[i]) == getpid() &&
                        (ids[i].spec.client & ~clients[c].resource_mask) == clients[c].resource_base) {
                        clients[count++] = clients[c];
                        break;
                    }
            post_below(DefaultRootWindow(display), clients, count, &event);
        }
        XResClientIdsDestroy(nids, ids);
        if (clients)
            XFree(clients);
    }
    XFlush(display);
    pthread_mutex_unlock(&lock);
    return 1;
}
