/* Stand-in for a real serial port's modem lines, for the pty that replaces the serial line here.
 * Mono's SerialPort.Open reads and sets the modem lines (ioctl TIOCMGET / TIOCMSET), which a pty
 * refuses with ENOTTY, so Open fails. Loaded with LD_PRELOAD, this lets those two calls succeed on
 * such a device, TIOCMGET reporting no lines set; every other call goes through unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result < 0 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
