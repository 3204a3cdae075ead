/* Stand-in for the COM2 serial line, loaded with LD_PRELOAD: the port is a pseudo-terminal that
   the scale stand-in makes, and a pseudo-terminal has no character size, parity or modem lines.
   Where the device refuses the port's 7 data bits and even parity, the settings are applied with
   the device's own size and parity; where it has no modem lines (RTS, DTR), they are kept here. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>

int tcsetattr(int fd, int action, const struct termios *settings)
{
    int (*real)(int, int, const struct termios *) = dlsym(RTLD_NEXT, "tcsetattr");
    struct termios kept;
    if (real(fd, action, settings) == 0) return 0;
    if (errno != EINVAL || tcgetattr(fd, &kept) != 0) return -1;
    tcflag_t own = kept.c_cflag & (CSIZE | PARENB | PARODD);
    kept = *settings;
    kept.c_cflag = (kept.c_cflag & ~(CSIZE | PARENB | PARODD)) | own;
    return real(fd, action, &kept);
}

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, void *);
    static int lines;
    va_list args;
    va_start(args, request);
    void *argument = va_arg(args, void *);
    va_end(args);
    if (!real) real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real(fd, request, argument);
    if (result == 0 || errno != ENOTTY) return result;
    int *bits = argument;
    switch (request) {
    case TIOCMGET: *bits = lines; return 0;
    case TIOCMSET: lines = *bits; return 0;
    case TIOCMBIS: lines |= *bits; return 0;
    case TIOCMBIC: lines &= ~*bits; return 0;
    }
    return result;
}
