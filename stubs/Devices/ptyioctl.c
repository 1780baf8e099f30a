/*
 * Stands in for the modem-control lines of a real serial port.
 * A pseudo-terminal has no DTR/RTS/CTS/DSR/CD lines, so the kernel refuses
 * TIOCMBIS, TIOCMBIC, TIOCMSET and TIOCMGET on it ("Inappropriate ioctl for
 * device"), and SerialPort.Open fails. Loaded with LD_PRELOAD, this library
 * passes every ioctl to the real one first; only when one of those four is
 * refused on a terminal does it answer success itself (TIOCMGET reports
 * DTR, RTS, CTS, DSR and CD set).
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

typedef int (*ioctl_fn)(int, unsigned long, ...);

int ioctl(int fd, unsigned long request, ...)
{
    static ioctl_fn s_pfnRealIoctl = 0;
    va_list args;
    void *pArg;
    int intResult;
    int intSavedErrno;

    va_start(args, request);
    pArg = va_arg(args, void *);
    va_end(args);

    if (s_pfnRealIoctl == 0)
        s_pfnRealIoctl = (ioctl_fn)dlsym(RTLD_NEXT, "ioctl");
    if (s_pfnRealIoctl == 0) {
        errno = ENOSYS;
        return -1;
    }

    intResult = s_pfnRealIoctl(fd, request, pArg);
    if (intResult != -1)
        return intResult;
    if (request != TIOCMBIS && request != TIOCMBIC &&
        request != TIOCMSET && request != TIOCMGET)
        return intResult;

    intSavedErrno = errno;
    if ((intSavedErrno != ENOTTY && intSavedErrno != EINVAL) || !isatty(fd)) {
        errno = intSavedErrno;
        return intResult;
    }
    if (request == TIOCMGET && pArg != 0)
        *(int *)pArg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
    errno = 0;
    return 0;
}
