/* Shim for Mono's SerialPort on a pty: an LD_PRELOAD library.
   A pseudo-terminal refuses the modem-line ioctls (TIOCMGET/TIOCMSET/
   TIOCMBIS/TIOCMBIC) with ENOTTY, which makes SerialPort.Open fail.
   When the real ioctl refuses one of these, pretend it worked and keep
   the line state here. Everything else goes to the real ioctl.
   Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int lines = TIOCM_DTR | TIOCM_RTS;
static const int always = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;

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
    if (r == 0 || (errno != ENOTTY && errno != EINVAL))
        return r;

    switch (request) {
    case TIOCMGET: *(int *)arg = lines | always; return 0;
    case TIOCMSET: lines = *(int *)arg; return 0;
    case TIOCMBIS: lines |= *(int *)arg; return 0;
    case TIOCMBIC: lines &= ~*(int *)arg; return 0;
    }
    return r;
}
