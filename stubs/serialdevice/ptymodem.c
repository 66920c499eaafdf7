/*
 * Stand-in for the modem-control lines of a serial port, for the serial device stand-in
 * (serialdevice.py), which sits on a pseudo-terminal.  Mono's SerialPort.Open sets DTR/RTS
 * with ioctl(TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC); a pseudo-terminal has no such lines and the
 * kernel answers ENOTTY, so Open throws "Inappropriate ioctl for device".  Loaded into the
 * program with LD_PRELOAD, this answers those four requests on a terminal that lacks them as a
 * port whose lines are all up would; every other ioctl, and every fd that has the lines, goes
 * to the C library unchanged.
 *
 * Build:  make -C stubs/serialdevice     (= cc -shared -fPIC -O2 -o libptymodem.so ptymodem.c -ldl)
 * Use:    LD_PRELOAD=$PWD/stubs/serialdevice/libptymodem.so mono PellaRix.exe
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, ...);
	va_list ap;
	va_start(ap, request);
	void *arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	int result = real_ioctl(fd, request, arg);
	if (result == -1 && (errno == ENOTTY || errno == EINVAL) &&
	    (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
		int saved = errno;
		if (!isatty(fd)) {
			errno = saved;
			return result;
		}
		if (request == TIOCMGET && arg)
			*(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
		errno = 0;
		return 0;
	}
	return result;
}
