/*
 * LD_PRELOAD library for the PLC stand-in: Mono's SerialPort.Open sets and reads the modem lines
 * (DTR, RTS) of the port, which a pseudo-terminal does not have, and fails. This answers those
 * ioctls with success on a terminal that refuses them. A pseudo-terminal has no parity bit either:
 * the C library refuses settings with parity on one, so they are set again without it. Every other
 * call goes to the C library.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, req, arg);
    if (r < 0 && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC) && isatty(fd)) {
        if (req == TIOCMGET)
            *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return r;
}

int tcsetattr(int fd, int act, const struct termios *t)
{
    static int (*real)(int, int, const struct termios *);
    if (!real)
        real = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
    int r = real(fd, act, t);
    if (r < 0 && errno == EINVAL && (t->c_cflag & PARENB) && isatty(fd)) {
        struct termios sin = *t;
        sin.c_cflag &= ~PARENB;
        r = real(fd, act, &sin);
    }
    return r;
}
