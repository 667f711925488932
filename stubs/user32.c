/* Stands in for Windows' user32.dll under Mono: the four functions that MainForm.vb declares, done
   on the X display in $DISPLAY through Xlib. Mono loads it for Lib "user32" when LD_LIBRARY_PATH
   names this folder. Top-level windows are the root window's children, topmost first. */
#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <dlfcn.h>
#include <string.h>
#include "wire.h"

#define GW_HWNDNEXT 2

static Display *dpy;

/* The connection to $DISPLAY, opened at the first call; NULL where there is none. */
static Display *display(void)
{
    return dpy ? dpy : (dpy = XOpenDisplay(NULL));
}

/* The top-level windows, bottom first as XQueryTree gives them; XFree the result. */
static Window *children(unsigned *n)
{
    Window root, parent, *w = NULL;
    *n = 0;
    if (display())
        XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &w, n);
    return w;
}

static int matches(Window w, const char *cls, const char *title)
{
    char *name = NULL;
    XClassHint hint = { NULL, NULL };
    int ok = (title == NULL || (XFetchName(dpy, w, &name) && strcmp(name, title) == 0)) &&
        (cls == NULL || (XGetClassHint(dpy, w, &hint) && strcmp(hint.res_class, cls) == 0));
    if (name) XFree(name);
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    return ok;
}

Window FindWindowA(const char *cls, const char *title)
{
    unsigned n;
    Window *w = children(&n), found = 0;
    while (n > 0 && found == 0)
        if (matches(w[--n], cls, title))
            found = w[n];
    if (w) XFree(w);
    return found;
}

Window GetWindow(Window hwnd, int flag)
{
    unsigned n, i;
    Window *w = hwnd ? children(&n) : NULL, next = 0;
    for (i = 1; w && flag == GW_HWNDNEXT && i < n; i++)
        if (w[i] == hwnd)
            next = w[i - 1];
    if (w) XFree(w);
    return next;
}

int GetWindowTextA(Window hwnd, char *text, int size)
{
    char *name = NULL;
    int length = 0;
    if (size > 0 && display() && XFetchName(dpy, hwnd, &name) && name) {
        length = strlen(name);
        if (length > size - 1)
            length = size - 1;
        memcpy(text, name, length);
        XFree(name);
    }
    if (size > 0)
        text[length] = 0;
    return length;
}

/* Hands a message that another program sent to a window of this process into its window
   procedure, through System.Windows.Forms's XplatUI.SendMessage and Mono's embedding API. */
static intptr_t deliver(const Record *r, char *data)
{
    static void *(*invoke)(void *, void *, void **, void **), *(*unbox)(void *), *send;
    if (send == NULL) {
        void *(*image)(const char *) = dlsym(RTLD_DEFAULT, "mono_image_loaded");
        void *(*klass)(void *, const char *, const char *) = dlsym(RTLD_DEFAULT, "mono_class_from_name");
        void *(*method)(void *, const char *, int) = dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
        invoke = dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
        unbox = dlsym(RTLD_DEFAULT, "mono_object_unbox");
        send = method(klass(image("System.Windows.Forms"), "System.Windows.Forms", "XplatUI"), "SendMessage", 4);
    }
    COPYDATASTRUCT cd = { r->dwData, r->cbData, data };
    intptr_t hwnd = r->hwnd, wParam = r->wParam, lParam = r->msg == WM_COPYDATA ? (intptr_t)&cd : 0;
    int32_t msg = r->msg;
    void *args[] = { &hwnd, &msg, &wParam, &lParam }, *exception = NULL;
    void *result = invoke(send, NULL, args, &exception);
    return result && !exception ? *(intptr_t *)unbox(result) : 0;
}

/* Sends msg to the program that owns hwnd and waits for its result, meanwhile delivering the
   messages that it sends back to this process's windows. */
int SendMessageA(Window hwnd, unsigned msg, int wParam, const COPYDATASTRUCT *lParam)
{
    struct sockaddr_un a;
    Record r = { hwnd, msg, wParam, 0, 0 };
    int fd = socket(AF_UNIX, SOCK_STREAM, 0);
    char *data = NULL;
    if (msg == WM_COPYDATA)
        r.dwData = lParam->dwData, r.cbData = lParam->cbData;
    if (connect(fd, (struct sockaddr *)&a, address(hwnd, &a)) != 0 ||
        !put(fd, r, msg == WM_COPYDATA ? lParam->lpData : NULL))
        r.msg = RESULT, r.wParam = 0;
    else
        while ((data = get(fd, &r)) != NULL && r.msg != RESULT) {
            Record answer = { r.hwnd, RESULT, deliver(&r, data), 0, 0 };
            free(data);
            put(fd, answer, NULL);
        }
    free(data);
    close(fd);
    return r.msg == RESULT ? r.wParam : 0;
}
