/* ptyshim.c - LD_PRELOAD shim for running Mono's SerialPort on a Linux pseudo-terminal (test aid,
 * see shared PROTOCOL.md section 10). Mono 6.8 fails SerialPort.Open on a pty because the modem
 * line ioctls TIOCMGET/TIOCMSET answer ENOTTY. When one of TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC
 * really fails with ENOTTY or EINVAL, report success (TIOCMGET then says DTR|RTS|CTS|DSR|CD);
 * every other call passes through untouched.
 * Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, req, arg);
    if (r == -1 && (errno == ENOTTY || errno == EINVAL) &&
        (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET && arg) *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        return 0;
    }
    return r;
}
