/* Stand-in for hookdll.dll, the program's native keyboard hook, which can't be had here.
   Built as libhookdll.so, the name under which Mono finds Lib "hookdll.dll". installhook keeps the
   callback and watches every key press and release of the X display with the RECORD extension; each
   reaches the callback as WM_KEYDOWN or WM_KEYUP with a KBDLLHOOKSTRUCT holding the Windows
   virtual-key code (Esc, PageUp, PageDown and Home, the keys the program acts on; 0 for
   the others). The watching thread never calls the program itself: each event reaches the callback
   on a short thread of its own, which the watching thread joins, so that the program's exit does
   not wait for the watching thread. UnHook stops watching. */
#include <X11/Xlib.h>
#include <X11/XKBlib.h>
#include <X11/keysym.h>
#include <X11/extensions/record.h>
#include <pthread.h>

typedef struct { int vkCode, scanCode, flags, time, dwExtraInfo; } KBDLLHOOKSTRUCT;
typedef void (*HookProc)(unsigned long message, KBDLLHOOKSTRUCT *ks);

static HookProc callback;
static Display *ctrl, *data;
static XRecordContext context;
static pthread_t thread;
static int vk[256];

static int virtualkey(KeySym s)
{
    switch (s) {
    case XK_Escape: return 0x1B;
    case XK_Prior: return 0x21;
    case XK_Next: return 0x22;
    case XK_Home: return 0x24;
    }
    return 0;
}

typedef struct { unsigned long message; KBDLLHOOKSTRUCT ks; } KeyEvent;

static void *deliver(void *event)
{
    KeyEvent *e = event;
    callback(e->message, &e->ks);
    return NULL;
}

static void on_record(XPointer unused, XRecordInterceptData *d)
{
    if (d->category == XRecordFromServer && callback) {
        int type = d->data[0] & 0x7f, code = d->data[1];
        if (type == KeyPress || type == KeyRelease) {
            KeyEvent e = { type == KeyPress ? 0x100 : 0x101,
                           { vk[code], code, type == KeyRelease ? 0x80 : 0, (int)d->server_time, 0 } };
            pthread_t t;
            if (pthread_create(&t, NULL, deliver, &e) == 0)
                pthread_join(t, NULL);
        }
    }
    XRecordFreeData(d);
}

static void *record_loop(void *unused)
{
    XRecordEnableContext(data, context, on_record, NULL);
    return NULL;
}

int installhook(HookProc proc)
{
    callback = proc;
    if (ctrl)
        return 1;
    ctrl = XOpenDisplay(NULL);
    data = XOpenDisplay(NULL);
    if (!ctrl || !data)
        return 0;
    for (int code = 8; code < 256; code++)
        vk[code] = virtualkey(XkbKeycodeToKeysym(ctrl, code, 0, 0));
    XRecordClientSpec clients = XRecordAllClients;
    XRecordRange *range = XRecordAllocRange();
    range->device_events.first = KeyPress;
    range->device_events.last = KeyRelease;
    context = XRecordCreateContext(ctrl, 0, &clients, 1, &range, 1);
    XFree(range);
    XSync(ctrl, False);
    return context && pthread_create(&thread, NULL, record_loop, NULL) == 0;
}

void UnHook(void)
{
    if (!ctrl)
        return;
    XRecordDisableContext(ctrl, context);
    XSync(ctrl, False);
    pthread_join(thread, NULL);
    XRecordFreeContext(ctrl, context);
    XCloseDisplay(data);
    XCloseDisplay(ctrl);
    ctrl = data = NULL;
    callback = NULL;
}
