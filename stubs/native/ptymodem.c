/* Stand-in for the modem-control lines (DTR, RTS, CTS, DSR, CD) of a serial port, for a port that
 * is a pseudo-terminal (stubs/serial/start-serial.sh). Mono's SerialPort sets DTR and RTS when it
 * opens a port, and this Mono (6.8) takes the ENOTTY that Linux answers for a pseudo-terminal as a
 * failure, so the port cannot be opened. Loaded with LD_PRELOAD (bin/libptymodem.so), it answers
 * those requests on a terminal that has no modem lines as a port with all lines up would; every
 * other ioctl, and these on a real serial port, go to the C library unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int rc = real(fd, request, arg);
    if (rc == -1 && errno == ENOTTY && isatty(fd) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET) *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR;
        return 0;
    }
    return rc;
}
