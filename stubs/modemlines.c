/*
 * Stand-in for an RS232 cable's modem lines, loaded with LD_PRELOAD by the start command and
 * the tests. A pseudo-terminal has no modem lines, so the kernel refuses TIOCMGET, TIOCMBIS,
 * TIOCMBIC and TIOCMSET on it, and Mono's SerialPort then fails in Open (DTR) and CtsHolding.
 * Where the kernel refuses one of these, this reports CTS, DSR and CD held and accepts the
 * set calls. Every other ioctl goes to libc as it is.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*libc_ioctl)(int, unsigned long, void *);
    va_list args;
    void *argp;
    int result;

    va_start(args, request);
    argp = va_arg(args, void *);
    va_end(args);

    if (!libc_ioctl)
        libc_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    result = libc_ioctl(fd, request, argp);
    if (result == -1 && (errno == ENOTTY || errno == EINVAL)) {
        if (request == TIOCMGET) {
            *(int *)argp = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
            return 0;
        }
        if (request == TIOCMBIS || request == TIOCMBIC || request == TIOCMSET)
            return 0;
    }
    return result;
}
