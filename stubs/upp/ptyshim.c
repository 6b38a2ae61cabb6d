/* Stand-in help for the UPP pyrometer's serial pty: Mono's SerialPort asks the modem lines of the
 * port (TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC), which a pty does not have, and fails with ENOTTY.
 * Preloaded (LD_PRELOAD=ptyshim.so), this answers those four requests on a pty with "no lines
 * set" and passes every other ioctl on. Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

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
