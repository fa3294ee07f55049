/* Stand-in for the modem lines of a serial cable, for the stand-in AML link.
   A pseudo-terminal has no modem lines, so Mono's SerialPort.Open fails on it
   (TIOCMGET: "Inappropriate ioctl for device").  Preloaded (LD_PRELOAD), this
   answers TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC on a terminal that refuses
   them as a null-modem cable would: the lines this side sets (DTR, RTS) are
   kept, and the peer's lines (CTS, DSR, CD) read as asserted.  Every other
   call, and every call that the device answers itself, is passed on. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

#define MAX_FDS 4096

static int modem_lines[MAX_FDS];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int result, error, *bits;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    error = errno;
    if (result == 0 || error != ENOTTY || fd < 0 || fd >= MAX_FDS || !isatty(fd)) {
        errno = error;
        return result;
    }
    bits = (int *)arg;
    switch (request) {
    case TIOCMGET:
        *bits = modem_lines[fd] | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        return 0;
    case TIOCMSET:
        modem_lines[fd] = *bits & (TIOCM_DTR | TIOCM_RTS);
        return 0;
    case TIOCMBIS:
        modem_lines[fd] |= *bits & (TIOCM_DTR | TIOCM_RTS);
        return 0;
    case TIOCMBIC:
        modem_lines[fd] &= ~*bits;
        return 0;
    }
    errno = error;
    return result;
}
