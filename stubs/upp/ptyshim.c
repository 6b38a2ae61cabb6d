/* Stand-in help for the UPP pyrometer's serial pty: Mono's SerialPort asks the modem lines of the
 * port (TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC), which a pty does not have, and fails with ENOTTY;
 * and glibc's tcsetattr reports EINVAL when a pty drops the parity bit the port asks for (8E1),
 * so changing the baud rate of an open port fails. Preloaded (LD_PRELOAD=ptyshim.so), this
 * answers those four requests on a pty with "no lines set", takes a pty's settings as applied,
 * and passes everything else on. Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

int ioctl(int fd, unsigned long req, ...) {
    static int (*real)(int, unsigned long, ...);
    va_list ap; va_start(ap, req); void *arg = va_arg(ap, void *); va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, req, arg);
    if (r < 0 && errno == ENOTTY && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET && arg) *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return r;
}

int tcsetattr(int fd, int act, const struct termios *t) {
    static int (*real)(int, int, const struct termios *);
    if (!real) real = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
    int r = real(fd, act, t);
    const char *name = r < 0 && errno == EINVAL ? ttyname(fd) : NULL;
    if (name && strncmp(name, "/dev/pts/", 9) == 0) {
        errno = 0;
        return 0;
    }
    return r;
}
