/* A plain stand-in for DXSpotter, the DX-cluster spotting program that DXSpotterClient controls;
   the real program is not rebuilt here. `dxspotter NAME FILE` makes the top-level window
   "DXSpotter: NAME cluster" (class "#32770") beneath the others, and answers the messages that
   the user32 stand-in's SendMessageA brings to it (wire.h). Connecting to a cluster receives
   FILE's lines: those that begin "DX de" are spots, those that begin "To ALL" announcements. */
#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <string.h>
#include "wire.h"

#define WM_SYSCOMMAND 0x112
#define SC_CLOSE 0xF060

typedef struct { char *line[4096]; int n; } List;

static List screen, spots, announces;

static void add(List *list, const char *line)
{
    if (list->n < 4096)
        list->line[list->n++] = strdup(line);
}

/* The lines of list from its line first on, joined by CR LF. */
static char *join(const List *list, int first)
{
    char *text = NULL;
    size_t length;
    FILE *f = open_memstream(&text, &length);
    if (first < 0)
        first = 0;
    for (int i = first; i < list->n; i++)
        fprintf(f, "%s%s", i > first ? "\r\n" : "", list->line[i]);
    fclose(f);
    return text;
}

static void receive(const char *file)
{
    char line[1024];
    FILE *f = fopen(file, "r");
    while (f && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        add(&screen, line);
        if (strncmp(line, "DX de", 5) == 0)
            add(&spots, line);
        else if (strncmp(line, "To ALL", 6) == 0)
            add(&announces, line);
    }
    if (f) fclose(f);
}

int main(int argc, char **argv)
{
    Display *dpy = XOpenDisplay(NULL);
    struct sockaddr_un a;
    char title[300], *data, *reply, command[4096];
    int server = socket(AF_UNIX, SOCK_STREAM, 0), connected = 0;
    if (argc != 3 || dpy == NULL) {
        fprintf(stderr, "usage: dxspotter NAME FILE, with an X display in $DISPLAY\n");
        return 2;
    }
    Window w = XCreateSimpleWindow(dpy, DefaultRootWindow(dpy), 0, 0, 300, 60, 0, 0, 0xFFFFFF);
    XClassHint hint = { "dxspotter", "#32770" };
    if (bind(server, (struct sockaddr *)&a, address(w, &a)) != 0 || listen(server, 5) != 0) {
        perror("dxspotter");
        return 1;
    }
    snprintf(title, sizeof title, "DXSpotter: %s cluster", argv[1]);
    XStoreName(dpy, w, title);
    XSetClassHint(dpy, w, &hint);
    XLowerWindow(dpy, w);
    XMapWindow(dpy, w);
    XFlush(dpy);
    for (;;) {
        Record r;
        int fd = accept(server, NULL, NULL);
        if (fd < 0 || (data = get(fd, &r)) == NULL) {
            close(fd);
            continue;
        }
        Record answer = { r.hwnd, RESULT, 1, 0, 0 };
        if (r.msg == WM_SYSCOMMAND && r.wParam == SC_CLOSE) {
            put(fd, answer, NULL);
            XDestroyWindow(dpy, w);
            XCloseDisplay(dpy);
            return 0;
        }
        if (r.msg == WM_COPYDATA) {
            int i, n = r.cbData / 2 < (int)sizeof command - 1 ? r.cbData / 2 : (int)sizeof command - 1;
            Record back = { r.dwData, WM_COPYDATA, w, 0, 0 };
            for (i = 0; i < n; i++) /* the command comes as UTF-16 */
                command[i] = data[2 * i + 1] == 0 ? data[2 * i] : '?';
            command[n] = 0;
            reply = NULL;
            if (strncmp(command, "Connect:", 8) == 0) {
                connected = 1;
                asprintf(&reply, "Connected to %s", command + 8);
                add(&screen, reply);
                receive(argv[2]);
            } else if (strcmp(command, "Disconnect") == 0) {
                connected = 0;
                add(&screen, "Disconnected");
                reply = strdup("Disconnected");
            } else if (strcmp(command, "IsConnected") == 0)
                back.dwData = connected;
            else if (strcmp(command, "GetScreenText") == 0)
                reply = join(&screen, 0);
            else if (strcmp(command, "GetSpots") == 0)
                reply = join(&spots, 0);
            else if (strcmp(command, "GetAnnounces") == 0)
                reply = join(&announces, 0);
            else if (strcmp(command, "GetLast5DX") == 0)
                reply = join(&spots, spots.n - 5);
            else if (strcmp(command, "GetLast10DX") == 0)
                reply = join(&spots, spots.n - 10);
            else if (strncmp(command, "SendMessage:", 12) == 0)
                add(&screen, command + 12);
            back.cbData = reply ? strlen(reply) : 0;
            /* the reply goes to the window in the command's dwData, which waits for it */
            if (put(fd, back, reply))
                free(get(fd, &back));
            free(reply);
        }
        free(data);
        put(fd, answer, NULL);
        close(fd);
    }
}
