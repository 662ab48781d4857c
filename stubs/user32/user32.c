/* Stand-in for the two user32.dll functions DuoBooster declares (Windows only), built as libuser32.so.
   GetLastInputInfo reports the X server's last input time (XScreenSaver extension, libXss);
   ShowWindow does nothing and reports success. */
#include <stdint.h>
#include <stdlib.h>
#include <time.h>
#include <X11/Xlib.h>
#include <X11/extensions/scrnsaver.h>

typedef struct { uint32_t cbSize; uint32_t dwTime; } LASTINPUTINFO;

static Display *display;
static uint32_t last;

static uint32_t tick_count(void) {
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (uint32_t)(now.tv_sec * 1000u + now.tv_nsec / 1000000u);
}

int GetLastInputInfo(LASTINPUTINFO *info) {
    static XScreenSaverInfo *saver;
    if (!display && !(display = XOpenDisplay(NULL))) return 0;
    if (!saver && !(saver = XScreenSaverAllocInfo())) return 0;
    if (!XScreenSaverQueryInfo(display, DefaultRootWindow(display), saver)) return 0;
    uint32_t input = tick_count() - (uint32_t)saver->idle;
    /* The two clocks are read a moment apart: a shift of a few milliseconds is the same input. */
    if (abs((int32_t)(input - last)) > 50) last = input;
    info->dwTime = last;
    return 1;
}

int ShowWindow(int hwnd, int command) {
    (void)hwnd; (void)command;
    return 1;
}
