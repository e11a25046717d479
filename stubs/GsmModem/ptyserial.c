/* A stand-in for the modem-control lines of a real serial port, for the GSM modem stand-in
 * (gsm_modem.py): a pseudo-terminal has no DTR/RTS/CTS/DSR, and Mono's SerialPort.Open fails on
 * the ENOTTY its TIOCMGET gets there. Loaded with LD_PRELOAD, this answers those ioctls on a
 * terminal that lacks them: the lines read as DSR+CTS+CD up, settings are accepted. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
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
    if (r == -1 && (errno == ENOTTY || errno == EINVAL) && isatty(fd) &&
        (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET)
            *(int *)arg = TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
        return 0;
    }
    return r;
}
