/* The wire between the user32 stand-in's SendMessageA (user32.c) and the program that owns the
   window it sends to: one Unix socket for each window, named after it. Each message is a Record
   and its cbData bytes of data; the answer is a Record whose msg is RESULT, its wParam the result. */
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/socket.h>
#include <sys/un.h>
#include <unistd.h>

#define WM_COPYDATA 0x4A
#define RESULT -1

typedef struct { int64_t hwnd, msg, wParam, dwData, cbData; } Record;
typedef struct { intptr_t dwData; int32_t cbData; void *lpData; } COPYDATASTRUCT;

static socklen_t address(unsigned long hwnd, struct sockaddr_un *a)
{
    a->sun_family = AF_UNIX;
    a->sun_path[0] = 0;
    return offsetof(struct sockaddr_un, sun_path) + 1 +
        snprintf(a->sun_path + 1, sizeof a->sun_path - 1, "user32-%s-%lx", getenv("DISPLAY"), hwnd);
}

static int put(int fd, Record r, const void *data)
{
    return send(fd, &r, sizeof r, MSG_NOSIGNAL) == sizeof r &&
        (r.cbData == 0 || send(fd, data, r.cbData, MSG_NOSIGNAL) == r.cbData);
}

static int full(int fd, void *p, size_t n)
{
    ssize_t k;
    while (n > 0 && (k = read(fd, p, n)) > 0)
        p = (char *)p + k, n -= k;
    return n == 0;
}

/* Reads a record and returns its data followed by a NUL, or NULL where the other side is gone. */
static char *get(int fd, Record *r)
{
    char *data;
    if (!full(fd, r, sizeof *r) || r->cbData < 0)
        return NULL;
    data = calloc(r->cbData + 1, 1);
    if (!full(fd, data, r->cbData)) {
        free(data);
        return NULL;
    }
    return data;
}
