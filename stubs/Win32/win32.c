/*
 * Stand-in for the few Windows user32 and shell32 calls the program makes, for running under Mono
 * on X11. Built as libuser32.so and libShell32.so beside the program (see Directory.Build.targets).
 * Window calls work on the X11 window behind a Mono window handle.
 */
#include <X11/Xlib.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t x, y; } POINT;
typedef struct { uint32_t length, flags, showCmd; POINT ptMinPosition, ptMaxPosition; RECT rcNormalPosition; } WINDOWPLACEMENT;

static int failed;
static int on_error(Display *d, XErrorEvent *e) { (void)d; (void)e; failed = 1; return 0; }

static Display *open_display(void)
{
    static Display *display;
    if (!display) {
        display = XOpenDisplay(NULL);
        XSetErrorHandler(on_error);
    }
    return display;
}

/* The window's place on the screen as its normal (restored) position; 1 when the window exists. */
int GetWindowPlacement(void *hwnd, WINDOWPLACEMENT *placement)
{
    Display *d = open_display();
    Window root, child;
    int x, y, rx, ry;
    unsigned int width, height, border, depth;
    if (!d || !placement) return 0;
    failed = 0;
    if (!XGetGeometry(d, (Window)hwnd, &root, &x, &y, &width, &height, &border, &depth)) return 0;
    XTranslateCoordinates(d, (Window)hwnd, root, 0, 0, &rx, &ry, &child);
    XSync(d, False);
    if (failed) return 0;
    placement->flags = 0;
    placement->showCmd = 1;
    placement->rcNormalPosition.left = rx;
    placement->rcNormalPosition.top = ry;
    placement->rcNormalPosition.right = rx + (int32_t)width;
    placement->rcNormalPosition.bottom = ry + (int32_t)height;
    return 1;
}

/* Raises the window and gives it the focus; 1 when the window exists. */
int SetForegroundWindow(void *hwnd)
{
    Display *d = open_display();
    if (!d || !hwnd) return 0;
    failed = 0;
    XRaiseWindow(d, (Window)hwnd);
    XSetInputFocus(d, (Window)hwnd, RevertToParent, CurrentTime);
    XSync(d, False);
    return !failed;
}

/* Mono draws a ListView's scroll bars as its own child controls, so X11 has none to hide. */
int ShowScrollBar(void *hwnd, int bar, int show)
{
    (void)bar; (void)show;
    return hwnd != NULL;
}

/* FOLDERID_Downloads {374DE290-123F-4565-9164-39C4925E467B} as the GUID's bytes. */
static const unsigned char downloads[16] = { 0x90, 0xE2, 0x4D, 0x37, 0x3F, 0x12, 0x65, 0x45,
                                             0x91, 0x64, 0x39, 0xC4, 0x92, 0x5E, 0x46, 0x7B };

/* The Downloads folder: XDG_DOWNLOAD_DIR, else $HOME/Downloads, as a UTF-16 string the caller
 * frees with FreeCoTaskMem (free under Mono). Other folders are not known here. */
int32_t SHGetKnownFolderPath(const unsigned char *rfid, uint32_t flags, void *token, uint16_t **path)
{
    const char *dir = getenv("XDG_DOWNLOAD_DIR");
    char buffer[4096];
    size_t i, n;
    (void)flags; (void)token;
    *path = NULL;
    if (memcmp(rfid, downloads, 16) != 0) return (int32_t)0x80070002;
    if (!dir || !*dir) {
        const char *home = getenv("HOME");
        if (!home) return (int32_t)0x80070002;
        strncpy(buffer, home, sizeof buffer - 11);
        buffer[sizeof buffer - 11] = 0;
        strcat(buffer, "/Downloads");
        dir = buffer;
    }
    n = strlen(dir);
    *path = malloc((n + 1) * sizeof(uint16_t));
    if (!*path) return (int32_t)0x8007000E;
    for (i = 0; i <= n; i++) (*path)[i] = (unsigned char)dir[i];
    return 0;
}
