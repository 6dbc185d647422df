/* Stand-in for a real serial port's modem lines: an LD_PRELOAD library that lets Mono's
 * SerialPort set RTS/DTR on a pseudo-terminal. The modem-line ioctls (TIOCMBIS, TIOCMBIC,
 * TIOCMSET, TIOCMGET) have nothing behind them on a pty and fail with ENOTTY; here they succeed,
 * and TIOCMGET reports the lines that were set. Every other ioctl goes to the C library. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int modem_lines = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result == -1 && (errno == ENOTTY || errno == EINVAL)) {
        int *bits = (int *)arg;
        switch (request) {
        case TIOCMBIS: modem_lines |= *bits; return 0;
        case TIOCMBIC: modem_lines &= ~*bits; return 0;
        case TIOCMSET: modem_lines = *bits; return 0;
        case TIOCMGET: *bits = modem_lines; return 0;
        }
    }
    return result;
}
