/*
 * Stand-in help for the serial line: an LD_PRELOAD shim so that Mono's SerialPort can open a
 * pseudo-terminal. Mono sets DTR and RTS with the modem-line ioctls, which a pty refuses with
 * ENOTTY; for a pty this shim answers TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC itself and
 * passes every other call to the C library.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <stdio.h>
#include <string.h>
#include <sys/ioctl.h>
#include <unistd.h>

static int modem_lines = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;

static int is_pty(int fd)
{
    char link[64], target[256];
    ssize_t n;
    snprintf(link, sizeof link, "/proc/self/fd/%d", fd);
    n = readlink(link, target, sizeof target - 1);
    if (n < 0)
        return 0;
    target[n] = '\0';
    return strncmp(target, "/dev/pts/", 9) == 0 || strcmp(target, "/dev/ptmx") == 0;
}

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);

    if ((request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC) && is_pty(fd)) {
        int *lines = (int *)arg;
        switch (request) {
        case TIOCMGET: *lines = modem_lines; break;
        case TIOCMSET: modem_lines = *lines; break;
        case TIOCMBIS: modem_lines |= *lines; break;
        case TIOCMBIC: modem_lines &= ~*lines; break;
        }
        return 0;
    }
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    return real_ioctl(fd, request, arg);
}
