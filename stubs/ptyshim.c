/* A stand-in for the driver of the USB serial cable, put in with LD_PRELOAD. Mono's SerialPort
 * sets DTR and RTS with TIOCMGET and TIOCMSET, which a real cable accepts and a pseudo-terminal
 * refuses. This ioctl answers those two requests with success when the real call fails, so Mono
 * can open the pty that stands in for the cable. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int result;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
