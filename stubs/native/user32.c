/* Stand-in for the Windows DLL user32 (EnumWindows, GetWindowText) on an X display (DISPLAY):
   a window handle is the X window id of a top-level window, its text the window's title. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <stdlib.h>
#include <string.h>

typedef int (*WNDENUMPROC)(int hwnd, int lparam);

static Display *anzeige;

static int fehler_ignorieren(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static Display *verbinden(void)
{
    if (!anzeige) {
        anzeige = XOpenDisplay(NULL);
        XSetErrorHandler(fehler_ignorieren);
    }
    return anzeige;
}

int EnumWindows(WNDENUMPROC rueckruf, int lparam)
{
    Window wurzel, eltern, *kinder = NULL;
    unsigned int anzahl = 0, i;
    Display *d = verbinden();
    if (!d || !XQueryTree(d, DefaultRootWindow(d), &wurzel, &eltern, &kinder, &anzahl))
        return 0;
    for (i = 0; i < anzahl; i++)
        if (!rueckruf((int)kinder[i], lparam))
            break;
    if (kinder)
        XFree(kinder);
    return 1;
}

/* The title as UTF-8: _NET_WM_NAME, else WM_NAME. Returns a malloc'd string or NULL. */
static char *titel(long hwnd)
{
    Display *d = verbinden();
    Atom typ, utf8, netname;
    int format;
    unsigned long anzahl, rest;
    unsigned char *daten = NULL;
    char *name = NULL;
    if (!d)
        return NULL;
    utf8 = XInternAtom(d, "UTF8_STRING", False);
    netname = XInternAtom(d, "_NET_WM_NAME", False);
    if (XGetWindowProperty(d, (Window)hwnd, netname, 0, 1024, False, utf8, &typ, &format,
                           &anzahl, &rest, &daten) == Success && daten && anzahl > 0) {
        name = strdup((char *)daten);
    } else if (XFetchName(d, (Window)hwnd, &name) && name) {
        char *kopie = strdup(name);
        XFree(name);
        name = kopie;
    } else {
        name = NULL;
    }
    if (daten)
        XFree(daten);
    return name;
}

/* GetWindowText(hwnd, buffer, size): copies the title and returns its length. Mono binds the
   program's Declare Auto to this exact name, with a buffer of one byte a character (UTF-8). */
int GetWindowText(long hwnd, char *puffer, int groesse)
{
    char *name = titel(hwnd);
    int laenge = 0;
    if (groesse > 0) {
        if (name) {
            laenge = (int)strlen(name);
            if (laenge > groesse - 1)
                laenge = groesse - 1;
            memcpy(puffer, name, laenge);
        }
        puffer[laenge] = 0;
    }
    free(name);
    return laenge;
}
