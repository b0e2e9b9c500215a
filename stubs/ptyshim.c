/*
 * LD_PRELOAD shim for Mono's SerialPort on a pseudo-terminal (socat pty pairs in the tests). A pty
 * refuses the modem-line ioctls TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC that SerialPort.Open uses
 * for DTR and RTS; this keeps those lines in a variable of its own when the real ioctl refuses, and
 * passes every other call through unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int modemLines = TIOCM_DSR | TIOCM_CTS | TIOCM_CAR;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int rc = real_ioctl(fd, request, arg);
    if (rc == 0) return rc;
    switch (request) {
    case TIOCMGET: *(int *)arg = modemLines; return 0;
    case TIOCMSET: modemLines = *(int *)arg; return 0;
    case TIOCMBIS: modemLines |= *(int *)arg; return 0;
    case TIOCMBIC: modemLines &= ~*(int *)arg; return 0;
    default: return rc;
    }
}
