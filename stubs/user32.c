/* Stand-in for user32.dll, which is not here: the five calls that WinInfo.vb makes, over the X
   display. A window handle is an X window id, the top-level windows are the root window's
   children, a title is WM_NAME and a window's process comes from the X-Resource extension.
   Built as libuser32.so beside LTVStart.exe. */
#include <X11/Xlib.h>
#include <X11/extensions/XRes.h>
#include <string.h>

typedef int (*WNDENUMPROC)(Window hWnd, long lParam);

static Display *dpy;
static XErrorHandler oldHandler;

/* A window may close between two calls; its errors are ignored, not fatal. */
static int ignoreError(Display *d, XErrorEvent *e) { return 0; }

static Display *begin(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    oldHandler = XSetErrorHandler(ignoreError);
    return dpy;
}

static void end(void)
{
    XSync(dpy, False);
    XSetErrorHandler(oldHandler);
}

int EnumWindows(WNDENUMPROC lpEnumFunc, long lParam)
{
    Window root, parent, *children = NULL;
    unsigned int n, i;
    int ok;

    if (!begin()) return 0;
    ok = XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &children, &n);
    end();
    for (i = 0; ok && i < n && lpEnumFunc(children[i], lParam); i++);
    if (children) XFree(children);
    return ok;
}

int GetWindowTextA(Window hWnd, char *lpString, int nMaxCount)
{
    char *name = NULL;
    int len = 0;

    if (nMaxCount <= 0 || !begin()) return 0;
    if (XFetchName(dpy, hWnd, &name) && name) {
        strncpy(lpString, name, nMaxCount - 1);
        lpString[nMaxCount - 1] = '\0';
        len = strlen(lpString);
        XFree(name);
    } else {
        lpString[0] = '\0';
    }
    end();
    return len;
}

/* Gives the process id; there is no thread id, so the process id is returned in its place. */
int GetWindowThreadProcessId(Window hWnd, int *lpdwProcessId)
{
    XResClientIdSpec spec = { hWnd, XRES_CLIENT_ID_PID_MASK };
    XResClientIdValue *ids = NULL;
    long count = 0;
    int pid = 0;

    if (!begin()) return 0;
    if (XResQueryClientIds(dpy, 1, &spec, &count, &ids) == Success) {
        if (count > 0 && XResGetClientPid(&ids[0]) > 0) pid = XResGetClientPid(&ids[0]);
        XResClientIdsDestroy(count, ids);
    }
    end();
    if (lpdwProcessId) *lpdwProcessId = pid;
    return pid;
}

/* 0 (SW_HIDE) unmaps the window, any other value maps it; returns whether it was shown. */
int ShowWindow(Window hWnd, int nCmdShow)
{
    XWindowAttributes attr;
    int wasVisible;

    if (!begin()) return 0;
    wasVisible = XGetWindowAttributes(dpy, hWnd, &attr) && attr.map_state != IsUnmapped;
    if (nCmdShow == 0)
        XUnmapWindow(dpy, hWnd);
    else
        XMapWindow(dpy, hWnd);
    end();
    return wasVisible;
}

int SetForegroundWindow(Window hWnd)
{
    if (!begin()) return 0;
    XRaiseWindow(dpy, hWnd);
    XSetInputFocus(dpy, hWnd, RevertToParent, CurrentTime);
    end();
    return 1;
}
