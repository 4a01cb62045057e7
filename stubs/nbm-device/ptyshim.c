/*
 * Stand-in support for the meter (a device), written from the protocol the program's code speaks:
 * an LD_PRELOAD shim so Mono's SerialPort can open a pseudo-terminal. A pty has no modem lines,
 * so the modem-line ioctls TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC fail there; this shim lets them
 * succeed (TIOCMGET reports DSR, CTS and CD up). Every other call goes to the real ioctl.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, void *);
	va_list ap;
	void *arg;
	int rc;

	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
	rc = real_ioctl(fd, request, arg);
	if (rc < 0 && (errno == ENOTTY || errno == EINVAL) &&
	    (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
		if (request == TIOCMGET && arg)
			*(int *)arg = TIOCM_DSR | TIOCM_CTS | TIOCM_CAR | TIOCM_DTR | TIOCM_RTS;
		errno = 0;
		rc = 0;
	}
	return rc;
}
