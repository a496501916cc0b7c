/*
 * Stand-in for the few Windows DLL functions the library calls (kernel32, advapi32, Gdi32, user32),
 * doing the same work on POSIX and X11. Built into libkernel32.so, libadvapi32.so, libGdi32.so and
 * libuser32.so, which Mono finds beside the assemblies.
 *
 * - Named mutexes: one record per name in the process (re-entrant for the owning thread), held
 *   across processes with flock() on a lock file, which the system frees when a process dies.
 * - Named file mappings: files under /dev/shm, mapped with mmap. Every open handle keeps a shared
 *   flock() on its file; a file that nobody holds that way counts as absent, as on Windows once the
 *   last handle is closed.
 * - RegisterHotKey grabs the key on the X root window from its own connection and thread, and posts
 *   WM_HOTKEY to the window the way Mono's X11 driver receives posted messages.
 */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <unistd.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>

static pthread_mutex_t g_lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t g_cond = PTHREAD_COND_INITIALIZER;

static void object_path(char *out, size_t size, const char *kind, const char *name)
{
    char dir[64];
    snprintf(dir, sizeof dir, "/dev/shm/win32stub-%u", (unsigned)getuid());
    mkdir(dir, 0700);
    int n = snprintf(out, size, "%s/%s-", dir, kind);
    for (const char *c = name; *c && n < (int)size - 1; c++)
        out[n++] = (*c == '/') ? '_' : *c;
    out[n] = 0;
}

/* ---- advapi32 ---- */

int InitializeSecurityDescriptor(void *descriptor, int revision) { (void)descriptor; return revision == 1; }
int SetSecurityDescriptorDacl(void *descriptor, int present, void *dacl, int defaulted)
{
    (void)descriptor; (void)present; (void)dacl; (void)defaulted;
    return 1;
}

/* ---- kernel32: mutexes ---- */

#define MUTEX_BASE 0x10000
#define MAX_MUTEXES 4096
typedef struct { char *name; int fd; pthread_t owner; int count; } named_mutex;
static named_mutex g_mutexes[MAX_MUTEXES];
static int g_mutexCount;

/* The same name gives the same handle, so a handle never needs closing. */
int CreateMutexA(void *attributes, int initialOwner, const char *name)
{
    (void)attributes; (void)initialOwner;
    char path[512];
    int handle = 0;
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < g_mutexCount && !handle; i++)
        if (strcmp(g_mutexes[i].name, name) == 0) handle = MUTEX_BASE + i;
    if (!handle && g_mutexCount < MAX_MUTEXES) {
        object_path(path, sizeof path, "mutex", name);
        int fd = open(path, O_RDWR | O_CREAT | O_CLOEXEC, 0600);
        if (fd >= 0) {
            g_mutexes[g_mutexCount].name = strdup(name);
            g_mutexes[g_mutexCount].fd = fd;
            handle = MUTEX_BASE + g_mutexCount++;
        }
    }
    pthread_mutex_unlock(&g_lock);
    return handle;
}

static named_mutex *mutex_of(int handle)
{
    int i = handle - MUTEX_BASE;
    return (i >= 0 && i < g_mutexCount) ? &g_mutexes[i] : NULL;
}

int WaitForSingleObject(int handle, int milliseconds)
{
    (void)milliseconds; /* the library only waits without limit */
    pthread_mutex_lock(&g_lock);
    named_mutex *m = mutex_of(handle);
    if (!m) { pthread_mutex_unlock(&g_lock); return -1; }
    pthread_t self = pthread_self();
    if (m->count > 0 && pthread_equal(m->owner, self)) {
        m->count++;
        pthread_mutex_unlock(&g_lock);
        return 0;
    }
    while (m->count > 0) pthread_cond_wait(&g_cond, &g_lock);
    m->owner = self;
    m->count = 1;
    int fd = m->fd;
    pthread_mutex_unlock(&g_lock);
    while (flock(fd, LOCK_EX) != 0 && errno == EINTR) {}
    return 0;
}

int ReleaseMutex(int handle)
{
    int ok = 0;
    pthread_mutex_lock(&g_lock);
    named_mutex *m = mutex_of(handle);
    if (m && m->count > 0 && pthread_equal(m->owner, pthread_self())) {
        ok = 1;
        if (--m->count == 0) {
            flock(m->fd, LOCK_UN);
            pthread_cond_broadcast(&g_cond);
        }
    }
    pthread_mutex_unlock(&g_lock);
    return ok;
}

/* ---- kernel32: file mappings ---- */

#define MAX_MAPPINGS 1024
static int g_mappingFd[MAX_MAPPINGS]; /* handle - 1 -> fd, 0 when free (fd 0 is never used here) */
typedef struct { void *address; size_t length; } view;
static view g_views[MAX_MAPPINGS];

static int new_mapping_handle(int fd)
{
    int handle = 0;
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < MAX_MAPPINGS && !handle; i++)
        if (g_mappingFd[i] == 0) { g_mappingFd[i] = fd; handle = i + 1; }
    pthread_mutex_unlock(&g_lock);
    if (!handle) close(fd);
    return handle;
}

int CreateFileMappingA(void *file, void *attributes, int protect, int sizeHigh, int sizeLow, const char *name)
{
    (void)file; (void)attributes; (void)protect; (void)sizeHigh;
    char path[512];
    object_path(path, sizeof path, "mapping", name);
    int fd = open(path, O_RDWR | O_CREAT | O_CLOEXEC, 0600);
    if (fd < 0) return 0;
    struct stat st;
    if (flock(fd, LOCK_EX | LOCK_NB) == 0) {
        /* nobody holds it: a new, zero-filled mapping */
        if (ftruncate(fd, 0) != 0 || ftruncate(fd, sizeLow) != 0) { close(fd); return 0; }
    } else {
        /* another handle holds it: open the existing one, grown if asked for more */
        flock(fd, LOCK_SH);
        if (fstat(fd, &st) == 0 && st.st_size < sizeLow && ftruncate(fd, sizeLow) != 0) { close(fd); return 0; }
    }
    flock(fd, LOCK_SH);
    return new_mapping_handle(fd);
}

int OpenFileMappingA(int access, int inherit, const char *name)
{
    (void)access; (void)inherit;
    char path[512];
    object_path(path, sizeof path, "mapping", name);
    int fd = open(path, O_RDWR | O_CLOEXEC);
    if (fd < 0) return 0;
    if (flock(fd, LOCK_EX | LOCK_NB) == 0) { close(fd); return 0; } /* left by no live handle */
    flock(fd, LOCK_SH);
    return new_mapping_handle(fd);
}

void *MapViewOfFile(int handle, int access, int offsetHigh, int offsetLow, int bytes)
{
    (void)offsetHigh;
    if (handle < 1 || handle > MAX_MAPPINGS || g_mappingFd[handle - 1] == 0) return NULL;
    int fd = g_mappingFd[handle - 1];
    struct stat st;
    size_t length = (size_t)bytes;
    if (length == 0 && fstat(fd, &st) == 0) length = (size_t)st.st_size - offsetLow;
    int protection = (access == 4) ? PROT_READ : PROT_READ | PROT_WRITE;
    void *address = mmap(NULL, length, protection, MAP_SHARED, fd, offsetLow);
    if (address == MAP_FAILED) return NULL;
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < MAX_MAPPINGS; i++)
        if (g_views[i].address == NULL) { g_views[i].address = address; g_views[i].length = length; break; }
    pthread_mutex_unlock(&g_lock);
    return address;
}

int UnmapViewOfFile(void *address)
{
    int ok = 0;
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < MAX_MAPPINGS; i++)
        if (g_views[i].address == address) {
            ok = munmap(address, g_views[i].length) == 0;
            g_views[i].address = NULL;
            break;
        }
    pthread_mutex_unlock(&g_lock);
    return ok;
}

int CloseHandle(void *value)
{
    long handle = (long)value;
    if (handle >= MUTEX_BASE) return mutex_of((int)handle) != NULL;
    if (handle < 1 || handle > MAX_MAPPINGS) return 0;
    pthread_mutex_lock(&g_lock);
    int fd = g_mappingFd[handle - 1];
    g_mappingFd[handle - 1] = 0;
    pthread_mutex_unlock(&g_lock);
    return fd != 0 && close(fd) == 0;
}

int FormatMessage(int flags, void *source, int id, int language, char *buffer, int size, void *arguments)
{
    (void)flags; (void)source; (void)language; (void)arguments;
    return snprintf(buffer, (size_t)size, "Win32 error %d", id);
}

/* ---- Gdi32 ---- */

/* GDI+'s private collection has already loaded the font from memory: nothing more to add. */
void *AddFontMemResourceEx(void *font, int size, void *reserved, int *count)
{
    (void)font; (void)size; (void)reserved;
    if (count) *count = 1;
    return (void *)1;
}

/* ---- user32: hot keys ---- */

#define MAX_HOTKEYS 64
typedef struct { long window; int id; unsigned modifiers; KeySym sym; KeyCode code; int vk; int wanted; int grabbed; } hotkey;
static hotkey g_hotkeys[MAX_HOTKEYS];
static Display *g_display;
static int g_wake[2] = {-1, -1};
static int g_pending; /* requests the X thread has yet to carry out */
static int g_grabFailed;
static Atom g_postAtom;

static KeySym keysym_of(int vk)
{
    if (vk >= 'A' && vk <= 'Z') return XK_a + (vk - 'A');
    if (vk >= '0' && vk <= '9') return XK_0 + (vk - '0');
    if (vk >= 0x70 && vk <= 0x7B) return XK_F1 + (vk - 0x70);
    switch (vk) {
    case 0x08: return XK_BackSpace; case 0x09: return XK_Tab; case 0x0D: return XK_Return;
    case 0x1B: return XK_Escape; case 0x20: return XK_space; case 0x21: return XK_Prior;
    case 0x22: return XK_Next; case 0x23: return XK_End; case 0x24: return XK_Home;
    case 0x25: return XK_Left; case 0x26: return XK_Up; case 0x27: return XK_Right;
    case 0x28: return XK_Down; case 0x2D: return XK_Insert; case 0x2E: return XK_Delete;
    }
    return NoSymbol;
}

static unsigned x_modifiers(int modifiers)
{
    return ((modifiers & 1) ? Mod1Mask : 0) | ((modifiers & 2) ? ControlMask : 0) |
           ((modifiers & 4) ? ShiftMask : 0) | ((modifiers & 8) ? Mod4Mask : 0);
}

static const unsigned g_ignored[] = {0, LockMask, Mod2Mask, LockMask | Mod2Mask};
static XErrorHandler g_previousHandler;
static int on_x_error(Display *display, XErrorEvent *error)
{
    if (display == g_display) { g_grabFailed = 1; return 0; }
    return g_previousHandler ? g_previousHandler(display, error) : 0;
}

/* Carries out grabs and releases asked for by RegisterHotKey and UnregisterHotKey. */
static void apply_requests(void)
{
    Window root = DefaultRootWindow(g_display);
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < MAX_HOTKEYS; i++) {
        hotkey *h = &g_hotkeys[i];
        if (h->wanted == h->grabbed) continue;
        if (h->wanted) h->code = XKeysymToKeycode(g_display, h->sym);
        g_previousHandler = XSetErrorHandler(on_x_error);
        g_grabFailed = !h->code && h->wanted;
        for (int k = 0; k < 4; k++) {
            if (h->wanted) XGrabKey(g_display, h->code, h->modifiers | g_ignored[k], root, True, GrabModeAsync, GrabModeAsync);
            else XUngrabKey(g_display, h->code, h->modifiers | g_ignored[k], root);
        }
        XSync(g_display, False);
        XSetErrorHandler(g_previousHandler);
        if (h->wanted && g_grabFailed) {
            for (int k = 0; k < 4; k++) XUngrabKey(g_display, h->code, h->modifiers | g_ignored[k], root);
            XSync(g_display, False);
            h->wanted = 0;
            h->window = 0;
        }
        h->grabbed = h->wanted;
    }
    g_pending = 0;
    pthread_cond_broadcast(&g_cond);
    pthread_mutex_unlock(&g_lock);
}

static void post_hotkey(const XKeyEvent *key)
{
    unsigned state = key->state & (ShiftMask | ControlMask | Mod1Mask | Mod4Mask);
    for (int i = 0; i < MAX_HOTKEYS; i++) {
        hotkey *h = &g_hotkeys[i];
        if (!h->grabbed || h->code != key->keycode || h->modifiers != state) continue;
        XEvent message;
        memset(&message, 0, sizeof message);
        message.xclient.type = ClientMessage;
        message.xclient.window = (Window)h->window;
        message.xclient.message_type = g_postAtom;
        message.xclient.format = 32;
        message.xclient.data.l[0] = h->window;
        message.xclient.data.l[1] = 0x312; /* WM_HOTKEY */
        message.xclient.data.l[2] = h->id;
        message.xclient.data.l[3] = ((long)h->vk << 16) | (h->modifiers & 0xFFFF);
        XSendEvent(g_display, (Window)h->window, False, NoEventMask, &message);
        XFlush(g_display);
    }
}

static void *x_thread(void *unused)
{
    (void)unused;
    struct pollfd fds[2] = {{ConnectionNumber(g_display), POLLIN, 0}, {g_wake[0], POLLIN, 0}};
    for (;;) {
        while (XPending(g_display)) {
            XEvent event;
            XNextEvent(g_display, &event);
            if (event.type == KeyPress) post_hotkey(&event.xkey);
        }
        if (g_pending) apply_requests();
        if (poll(fds, 2, -1) > 0 && (fds[1].revents & POLLIN)) {
            char c;
            if (read(g_wake[0], &c, 1) < 0) {}
        }
    }
    return NULL;
}

/* Opens the hot key thread's own X connection once; no display leaves hot keys as records only. */
static int start_x_thread(void)
{
    static int started;
    if (started) return g_display != NULL;
    started = 1;
    g_display = XOpenDisplay(NULL);
    if (!g_display || pipe(g_wake) != 0) return 0;
    g_postAtom = XInternAtom(g_display, "_SWF_PostMessageAtom", False);
    pthread_t thread;
    pthread_create(&thread, NULL, x_thread, NULL);
    pthread_detach(thread);
    return 1;
}

static int wait_for_x_thread(void)
{
    if (write(g_wake[1], "r", 1) < 0) return 0;
    while (g_pending) pthread_cond_wait(&g_cond, &g_lock);
    return 1;
}

int RegisterHotKey(void *window, int id, int modifiers, int vk)
{
    int ok = 0, slot = -1;
    pthread_mutex_lock(&g_lock);
    int display = start_x_thread();
    for (int i = 0; i < MAX_HOTKEYS; i++) {
        if (g_hotkeys[i].wanted && g_hotkeys[i].window == (long)window && g_hotkeys[i].id == id) break;
        if (!g_hotkeys[i].wanted && !g_hotkeys[i].grabbed && slot < 0) slot = i;
    }
    if (slot >= 0) {
        hotkey *h = &g_hotkeys[slot];
        h->window = (long)window; h->id = id; h->vk = vk; h->modifiers = x_modifiers(modifiers);
        h->sym = keysym_of(vk);
        if (display) {
            if (h->sym != NoSymbol) { h->wanted = 1; g_pending = 1; wait_for_x_thread(); ok = h->grabbed; }
        } else {
            h->wanted = h->grabbed = 1; /* recorded */
            ok = 1;
        }
    }
    pthread_mutex_unlock(&g_lock);
    return ok;
}

int UnregisterHotKey(void *window, int id)
{
    int ok = 0;
    pthread_mutex_lock(&g_lock);
    for (int i = 0; i < MAX_HOTKEYS; i++) {
        hotkey *h = &g_hotkeys[i];
        if (h->wanted && h->window == (long)window && h->id == id) {
            h->wanted = 0;
            ok = 1;
            if (g_display) { g_pending = 1; wait_for_x_thread(); } else h->grabbed = 0;
        }
    }
    pthread_mutex_unlock(&g_lock);
    return ok;
}
