/* Stand-in for the serial cable's modem lines: an LD_PRELOAD library (built by stubs/run).
   A pseudo-terminal has no modem lines, so ioctl TIOCMGET and TIOCMSET fail on it with ENOTTY,
   and Mono's SerialPort.Open, which sets DTR and RTS through them, fails. Only where the device
   refused them, this answers those two as a cable with CTS, DSR and CD up would, keeping the
   DTR and RTS that were last set. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int output_lines;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    va_start(args, request);
    int *lines = va_arg(args, int *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, lines);
    if (result != -1 || errno != ENOTTY)
        return result;
    if (request == TIOCMGET) {
        *lines = TIOCM_CTS | TIOCM_DSR | TIOCM_CD | output_lines;
        return 0;
    }
    if (request == TIOCMSET) {
        output_lines = *lines & (TIOCM_DTR | TIOCM_RTS);
        return 0;
    }
    return result;
}
