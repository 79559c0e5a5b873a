/* Part of the stand-in for the real ignition controller device, which we don't have.
 * LD_PRELOAD library: a pseudo-terminal has no modem lines, so Mono's SerialPort.Open on one fails
 * with "Inappropriate ioctl for device". Where TIOCMGET, TIOCMSET, TIOCMBIS or TIOCMBIC fails with
 * ENOTTY this reports success (TIOCMGET gives DSR, CTS and CD); every other call passes through.
 * Build: gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int saved = errno;
    int result = real(fd, request, arg);
    if (result == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET
            || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
        errno = saved;
        return 0;
    }
    return result;
}
