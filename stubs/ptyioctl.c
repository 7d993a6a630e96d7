/* Stand-in for the modem lines of a real serial port, loaded with LD_PRELOAD under the program.
   The kernel refuses TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC on a pseudo-terminal, and Mono's
   SerialPort.Open sends them for DTR. Where the kernel refuses one of those four, it is answered
   here as a port with CTS, DSR and CD up on which setting lines succeeds; every other ioctl, and
   those four on a real port, go to libc unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int r;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real(fd, request, arg);
    if (r == 0 || errno != ENOTTY)
        return r;
    if (request == TIOCMGET)
        *(int *)arg = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
    else if (request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC)
        return r;
    return 0;
}
