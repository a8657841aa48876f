/*
 * Stand-in for the modem lines of a serial port, for the board stand-in's pty.
 * Loaded with LD_PRELOAD. Mono's SerialPort sets DTR and RTS on Open through the ioctls below; a
 * pty has no modem lines, so they fail there and Open throws. When the real call fails on a
 * terminal that has no modem lines, this answers as a port whose lines are all low (TIOCMGET
 * reports 0) and the others succeed. Every other call, and every real serial port, is left as is.
 * It also stands in for .NET's ReadExisting, which returns "" at once when nothing was received:
 * Mono's reads BytesToRead bytes after a poll with the port's read timeout, infinite by default, so
 * with nothing received it waits for ever. A poll for input on one terminal, with no time limit and
 * nothing queued, returns at once as readable here; the read of 0 bytes that follows returns 0.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <poll.h>
#include <stdarg.h>
#include <unistd.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    void *arg;
    int result;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && (errno == ENOTTY || errno == EINVAL) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    int queued;

    if (!real_poll)
        real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    if (nfds == 1 && timeout < 0 && fds[0].events == POLLIN && isatty(fds[0].fd) &&
        ioctl(fds[0].fd, FIONREAD, &queued) == 0 && queued == 0) {
        fds[0].revents = POLLIN;
        return 1;
    }
    return real_poll(fds, nfds, timeout);
}
