/*
 * Stand-in for the USB HID-to-UART bridge library SLABHIDtoUART.dll (a Windows DLL), with a
 * stand-in of the measuring device behind it.  Neither the bridge nor the device is rebuilt:
 * this lets PellaRix's own device code (SLMRead*.vb) run under Mono on Linux.
 *
 * Build (what .ci/run calls):   make -C stubs/SLABHIDtoUART
 *   = cc -shared -fPIC -O2 -Wall -o libSLABHIDtoUART.so SLABHIDtoUART.c -lpthread
 *     (plus -DDEVICE_DATA_DEFAULT="<this folder>/device-data.txt")
 * Mono finds it for the name the VB Declares use ("SLABHIDtoUART.dll") when
 * libSLABHIDtoUART.so lies beside the program's .exe or in a folder of LD_LIBRARY_PATH
 * (Mono drops ".dll" and tries "lib<name>.so"); see README.
 *
 * The functions take their arguments as the VB Declares marshal them (SLMRead.vb,
 * frmAnlagenueber.vb): Integer = int, Byte = unsigned char, Boolean = 4-byte BOOL, UInt16 /
 * Short = 16 bits, ByRef = pointer, String = char buffer.  Handles are small integers (1, 2,
 * ...) so the program's Integer holds them; 0 is never a handle.  Status codes are the bridge
 * library's: 0 success, 0x01 device not found, 0x02 invalid handle, 0x03 invalid device object,
 * 0x04 invalid parameter, 0x12 read timed out (fewer bytes than asked for).
 *
 * Environment:
 *   PELLARIX_DEVICE_ABSENT=1         no device attached: GetNumDevices gives 0, Open fails.
 *   PELLARIX_DEVICE_DATA=<file>      recorded values the device downloads (format: see
 *                                    device-data.txt); default: device-data.txt beside the .so,
 *                                    else the one in this source folder.
 *   PELLARIX_DEVICE_LOG=<file>       also append the device's log lines (commands, settings,
 *                                    clock) to this file; they always go to stderr.
 *   PELLARIX_HID_READ_WAIT_MS=<ms>   longest wait of a read that finds too few bytes before it
 *                                    returns 0x12; default: the read timeout the program set
 *                                    with HidUart_SetTimeouts (1000 ms before any).
 *
 * The device (protocol of the gap map 4.2; bytes the program writes through HidUart_Write):
 *   '?'            wake-up; no answer.
 *   'O'            download of the memory.  The device starts sending when the program next
 *                  reads (the program empties the receive buffer right after writing 'O').
 *                  Lines "#<type><fields>\r\n":
 *                    #S iiii vvvv ssss   device id (4 chars), hex of version*100+year, hex serial
 *                    #I b hh cc          time base (0 minutes, 1 seconds), hex interval
 *                                        (01, 06, 3C minutes; 0A seconds), interval code as in W
 *                    #P ssss <14 settings chars> nn 000000 rr   hex EEPROM size, fill count (hex),
 *                                        ring mode rr "00" linear, "01"/"02" ring buffer
 *                    #T ddMMyyHHmmss     timestamp: the first T is the start
 *                    #D ppp ttt          hex Ptot (W/m2), temperature in 0.1 C as 12-bit two's
 *                                        complement (FF6 = -1.0 C)
 *                    #E nnnn             end, hex count of D records
 *                  (fields without the spaces shown here).  In ring-buffer mode the T record
 *                  follows the first "wrap" D records and holds the time that the program's
 *                  rewind (one interval per line before it, less two) turns into the start.
 *   'T'+12 digits  set the clock to ddMMyyHHmmss; answer "#R" + clock (12 digits) + "00\r\n".
 *   'R'            read the clock: the same answer without setting it.
 *   'W'+18 bytes   settings frame (19 bytes in all, see btnkalib): logged; answer the S and the
 *                  P record (the P record now carries the new settings).
 *   'A','S','H'    after a W: start a measurement as mean / logger / maximum; logged.
 *   CR, LF         ignored.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <pthread.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#ifndef DEVICE_DATA_DEFAULT
#define DEVICE_DATA_DEFAULT "device-data.txt"
#endif

#define HID_UART_SUCCESS 0x00
#define HID_UART_DEVICE_NOT_FOUND 0x01
#define HID_UART_INVALID_HANDLE 0x02
#define HID_UART_INVALID_DEVICE_OBJECT 0x03
#define HID_UART_INVALID_PARAMETER 0x04
#define HID_UART_READ_TIMED_OUT 0x12

#define MAXVALUES 100000

/* ---------------------------------------------------------------- the recorded data */

typedef struct {
	char device[5];
	int version, year, serial;
	int interval;          /* 1, 6, 60 minutes or 10 seconds */
	time_t start;          /* time of the first record */
	time_t clock0;         /* device clock at power-on */
	int ring, wrap;
	int eeprom;
	int n;
	int ptot[MAXVALUES];
	int tmes[MAXVALUES];   /* tenths of a degree */
} data_t;

static data_t *g_data;

static pthread_mutex_t g_lock = PTHREAD_MUTEX_INITIALIZER;
static int g_open_handle;      /* 0 = closed */
static int g_next_handle = 1;
static int g_read_timeout = 1000, g_write_timeout = 1000;
static int g_baud = 115200;
static unsigned char g_databits = 3, g_parity, g_stopbits, g_flow;

static char *g_rx;             /* bytes the device sent, not yet read */
static size_t g_rx_len, g_rx_cap;
static int g_download_pending;

static long g_clock_offset;    /* device clock = now + offset */
static int g_clock_set;

static unsigned char g_cmd[32];/* command being received */
static int g_cmd_len;
static char g_settings[19] = "W000000000101010100";  /* last W frame (factory values) */
static int g_woken;

static void logf_(const char *fmt, ...)
{
	char line[512];
	va_list ap;
	va_start(ap, fmt);
	vsnprintf(line, sizeof line, fmt, ap);
	va_end(ap);
	fprintf(stderr, "[device stand-in] %s\n", line);
	fflush(stderr);
	const char *path = getenv("PELLARIX_DEVICE_LOG");
	if (path && *path) {
		FILE *f = fopen(path, "a");
		if (f) {
			fprintf(f, "%s\n", line);
			fclose(f);
		}
	}
}

/* "dd.MM.yy HH:mm:ss" (local time) */
static int parse_time(const char *s, time_t *out)
{
	struct tm tm;
	memset(&tm, 0, sizeof tm);
	int d, m, y, H, M, S = 0;
	if (sscanf(s, "%d.%d.%d %d:%d:%d", &d, &m, &y, &H, &M, &S) < 5)
		return -1;
	tm.tm_mday = d;
	tm.tm_mon = m - 1;
	tm.tm_year = (y < 100 ? y + 2000 : y) - 1900;
	tm.tm_hour = H;
	tm.tm_min = M;
	tm.tm_sec = S;
	tm.tm_isdst = -1;
	*out = mktime(&tm);
	return 0;
}

static const char *data_path(char *buf, size_t size)
{
	const char *env = getenv("PELLARIX_DEVICE_DATA");
	if (env && *env)
		return env;
	Dl_info info;
	if (dladdr((void *)data_path, &info) && info.dli_fname) {
		snprintf(buf, size, "%s", info.dli_fname);
		char *slash = strrchr(buf, '/');
		if (slash) {
			snprintf(slash + 1, size - (slash + 1 - buf), "device-data.txt");
			if (access(buf, R_OK) == 0)
				return buf;
		}
	}
	return DEVICE_DATA_DEFAULT;
}

static void load_data(void)
{
	if (g_data)
		return;
	data_t *d = calloc(1, sizeof *d);
	strcpy(d->device, "0401");
	d->version = 34;
	d->year = 12;
	d->serial = 1234;
	d->interval = 1;
	d->start = time(NULL) - 3600;
	d->clock0 = time(NULL);
	d->eeprom = 0x8000;
	d->wrap = 10;
	char pathbuf[4096];
	const char *path = data_path(pathbuf, sizeof pathbuf);
	FILE *f = fopen(path, "r");
	if (!f) {
		logf_("cannot read the data file %s (%s); downloading no records", path, strerror(errno));
	} else {
		char line[256];
		int in_values = 0;
		while (fgets(line, sizeof line, f)) {
			char *hash = strchr(line, '#');
			if (hash)
				*hash = 0;
			char *p = line;
			while (*p == ' ' || *p == '\t')
				p++;
			if (!*p || *p == '\n' || *p == '\r')
				continue;
			if (in_values) {
				double pt, tm;
				if (sscanf(p, "%lf %lf", &pt, &tm) == 2 && d->n < MAXVALUES) {
					d->ptot[d->n] = (int)(pt + 0.5);
					d->tmes[d->n] = (int)(tm * 10 + (tm < 0 ? -0.5 : 0.5));
					d->n++;
				}
				continue;
			}
			char *colon = strchr(p, ':');
			if (!colon)
				continue;
			*colon = 0;
			char *v = colon + 1;
			while (*v == ' ' || *v == '\t')
				v++;
			v[strcspn(v, "\r\n")] = 0;
			for (char *e = v + strlen(v); e > v && (e[-1] == ' ' || e[-1] == '\t'); *--e = 0)
				;
			if (!strcmp(p, "device"))
				snprintf(d->device, sizeof d->device, "%-4.4s", v);
			else if (!strcmp(p, "version"))
				d->version = atoi(v);
			else if (!strcmp(p, "year"))
				d->year = atoi(v);
			else if (!strcmp(p, "serial"))
				d->serial = atoi(v);
			else if (!strcmp(p, "interval"))
				d->interval = atoi(v);
			else if (!strcmp(p, "start"))
				parse_time(v, &d->start);
			else if (!strcmp(p, "clock"))
				parse_time(v, &d->clock0);
			else if (!strcmp(p, "ring"))
				d->ring = atoi(v);
			else if (!strcmp(p, "wrap"))
				d->wrap = atoi(v);
			else if (!strcmp(p, "eeprom"))
				d->eeprom = (int)strtol(v, NULL, 16);
			else if (!strcmp(p, "values"))
				in_values = 1;
		}
		fclose(f);
		logf_("data %s: device %s, %d records, interval %d", path, d->device, d->n, d->interval);
	}
	g_data = d;
	g_clock_offset = (long)(d->clock0 - time(NULL));
}

/* ---------------------------------------------------------------- device output */

static void rx_put(const char *s, size_t n)
{
	if (g_rx_len + n > g_rx_cap) {
		g_rx_cap = (g_rx_len + n) * 2 + 256;
		g_rx = realloc(g_rx, g_rx_cap);
	}
	memcpy(g_rx + g_rx_len, s, n);
	g_rx_len += n;
}

static void rx_line(const char *fmt, ...)
{
	char line[256];
	va_list ap;
	va_start(ap, fmt);
	int n = vsnprintf(line, sizeof line - 2, fmt, ap);
	va_end(ap);
	line[n++] = '\r';
	line[n++] = '\n';
	rx_put(line, n);
}

static void fmt_clock(time_t t, char out[20])
{
	struct tm tm;
	localtime_r(&t, &tm);
	snprintf(out, 20, "%02u%02u%02u%02u%02u%02u", (unsigned)tm.tm_mday % 100, (unsigned)(tm.tm_mon + 1) % 100,
		 (unsigned)tm.tm_year % 100, (unsigned)tm.tm_hour % 100, (unsigned)tm.tm_min % 100,
		 (unsigned)tm.tm_sec % 100);
	out[12] = 0;
}

static int interval_seconds(void)
{
	return g_data->interval == 10 ? 10 : g_data->interval * 60;
}

static char interval_code(int interval)
{
	switch (interval) {
	case 60: return '0';
	case 6: return '1';
	case 1: return '2';
	case 10: return '3';
	}
	return '2';
}

static void send_S(void)
{
	data_t *d = g_data;
	rx_line("#S%s%04X%04X", d->device, d->version * 100 + d->year, d->serial);
}

static void send_P(void)
{
	data_t *d = g_data;
	int used = d->n * 100 / (d->eeprom / 4 > 0 ? d->eeprom / 4 : 1);
	if (used > 255)
		used = 255;
	/* [2..5] size, [6..19] settings bytes 10..18 of the last W and five '0', [20..21] fill,
	 * [22..27] zeros, [28..29] ring mode */
	rx_line("#P%04X%.9s00000%02X000000%02d", d->eeprom & 0xFFFF, g_settings + 10, used,
		d->ring);
}

static void send_download(void)
{
	data_t *d = g_data;
	char ts[20];
	int lines = 0, wrap = d->ring ? d->wrap : 0;
	if (wrap > d->n)
		wrap = d->n;
	send_S();
	rx_line("#I%c%02X0%c", d->interval == 10 ? '1' : '0', d->interval, interval_code(d->interval));
	send_P();
	lines = 3;
	for (int i = 0; i <= d->n; i++) {
		if (i == wrap) {
			/* the program sets start = T and, in ring mode, goes back one interval per line
			 * before the T (the T included) less two */
			int back = d->ring && wrap > 0 ? lines + 1 - 2 : 0;
			fmt_clock(d->start + (time_t)back * interval_seconds(), ts);
			rx_line("#T%s", ts);
			lines++;
		}
		if (i == d->n)
			break;
		int t = d->tmes[i];
		if (t < 0)
			t += 4096;
		rx_line("#D%03X%03X", d->ptot[i] & 0xFFF, t & 0xFFF);
		lines++;
	}
	rx_line("#E%04X", d->n);
	logf_("download: %d records sent (ring mode %d)", d->n, d->ring);
}

static time_t device_now(void)
{
	return time(NULL) + g_clock_offset;
}

static void send_clock(void)
{
	char ts[20];
	fmt_clock(device_now(), ts);
	rx_line("#R%s00", ts);
}

/* ---------------------------------------------------------------- device input */

static const char *w_meaning(void)
{
	static char buf[200];
	const char *cell[] = {"mono", "poly", "amorph"};
	const char *ival[] = {"1 h", "6 min", "1 min", "10 s"};
	int c = g_settings[12] - '0', iv = g_settings[16] - '0';
	snprintf(buf, sizeof buf, "sleep=%c cell=%c celltype=%s unit=%s interval=%s autooff=%s",
		 g_settings[10], g_settings[11], c >= 0 && c < 3 ? cell[c] : "?",
		 g_settings[14] == '1' ? "F" : "C", iv >= 0 && iv < 4 ? ival[iv] : "?",
		 g_settings[18] == '1' ? "on" : "off");
	return buf;
}

static int is_digit(unsigned char c)
{
	return c >= '0' && c <= '9';
}

static void device_byte(unsigned char b);

static void command_done(void)
{
	g_cmd_len = 0;
}

static void device_byte(unsigned char b)
{
	if (g_cmd_len > 0) {
		g_cmd[g_cmd_len++] = b;
		if (g_cmd[0] == 'T') {
			if (!is_digit(b)) {
				logf_("clock command broken off after %d digits", g_cmd_len - 2);
				command_done();
				device_byte(b);
				return;
			}
			if (g_cmd_len == 13) {
				char s[13];
				memcpy(s, g_cmd + 1, 12);
				s[12] = 0;
				char tbuf[32];
				snprintf(tbuf, sizeof tbuf, "%.2s.%.2s.%.2s %.2s:%.2s:%.2s", s, s + 2, s + 4,
					 s + 6, s + 8, s + 10);
				time_t t;
				if (parse_time(tbuf, &t) == 0) {
					g_clock_offset = (long)(t - time(NULL));
					g_clock_set = 1;
				}
				logf_("clock set: %s (T%s)", tbuf, s);
				send_clock();
				command_done();
			}
		} else if (g_cmd[0] == 'W') {
			if (g_cmd_len == 19) {
				memcpy(g_settings, g_cmd, 19);
				logf_("settings: %.19s (%s)", g_settings, w_meaning());
				send_S();
				send_P();
				command_done();
			}
		}
		return;
	}
	switch (b) {
	case '?':
		g_woken = 1;
		logf_("wake-up '?'");
		break;
	case 'O':
		if (!g_woken)
			logf_("download 'O' without a wake-up");
		else
			logf_("download 'O'");
		g_download_pending = 1;
		break;
	case 'T':
	case 'W':
		g_cmd[0] = b;
		g_cmd_len = 1;
		break;
	case 'R':
		logf_("clock read");
		send_clock();
		break;
	case 'A':
	case 'S':
	case 'H':
		logf_("measurement started: mode %c (%s)", b,
		      b == 'A' ? "mean" : b == 'S' ? "logger" : "maximum");
		break;
	case '\r':
	case '\n':
		break;
	default:
		logf_("unknown byte 0x%02X", b);
	}
}

/* ---------------------------------------------------------------- the bridge API */

static int device_absent(void)
{
	const char *e = getenv("PELLARIX_DEVICE_ABSENT");
	return e && *e && strcmp(e, "0") != 0;
}

static int valid(int handle)
{
	return handle != 0 && handle == g_open_handle;
}

/* vid, pid: 0 = any (SLMRead.vb passes them as UInt16; frmAnlagenueber's unused Declare as
 * strings, which arrive as pointers: either way they are not looked at) */
int HidUart_GetNumDevices(int *numDevices, unsigned short vid, unsigned short pid)
{
	(void)vid;
	(void)pid;
	if (!numDevices)
		return HID_UART_INVALID_PARAMETER;
	*numDevices = device_absent() ? 0 : 1;
	return HID_UART_SUCCESS;
}

int HidUart_Open(int *device, int deviceNum, unsigned short vid, unsigned short pid)
{
	(void)vid;
	(void)pid;
	if (!device)
		return HID_UART_INVALID_PARAMETER;
	if (device_absent() || deviceNum != 0)
		return HID_UART_DEVICE_NOT_FOUND;
	pthread_mutex_lock(&g_lock);
	load_data();
	if (g_open_handle)
		logf_("open: handle %d was still open, closed", g_open_handle);
	g_open_handle = g_next_handle;
	g_next_handle = g_next_handle % 250 + 1;
	*device = g_open_handle;
	g_rx_len = 0;
	g_cmd_len = 0;
	g_woken = 0;
	g_download_pending = 0;
	logf_("open: handle %d", g_open_handle);
	pthread_mutex_unlock(&g_lock);
	return HID_UART_SUCCESS;
}

int HidUart_Close(int device)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (valid(device)) {
		g_open_handle = 0;
		g_rx_len = 0;
		g_download_pending = 0;
		logf_("close: handle %d", device);
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

/* declared ByRef in the VB code */
int HidUart_Reset(int *device)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (device && valid(*device)) {
		g_rx_len = 0;
		g_cmd_len = 0;
		g_download_pending = 0;
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

int HidUart_IsOpened(int device, int *opened)
{
	if (!opened)
		return HID_UART_INVALID_PARAMETER;
	pthread_mutex_lock(&g_lock);
	*opened = valid(device);
	pthread_mutex_unlock(&g_lock);
	return HID_UART_SUCCESS;
}

int HidUart_Write(int device, const unsigned char *buffer, int numBytesToWrite, int *numBytesWritten)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_SUCCESS;
	if (!valid(device))
		st = HID_UART_INVALID_DEVICE_OBJECT;
	else if (!buffer || numBytesToWrite < 0)
		st = HID_UART_INVALID_PARAMETER;
	else
		for (int i = 0; i < numBytesToWrite; i++)
			device_byte(buffer[i]);
	if (numBytesWritten)
		*numBytesWritten = st == HID_UART_SUCCESS ? numBytesToWrite : 0;
	pthread_mutex_unlock(&g_lock);
	return st;
}

int HidUart_Read(int device, unsigned char *buffer, int numBytesToRead, int *numBytesRead)
{
	if (numBytesRead)
		*numBytesRead = 0;
	pthread_mutex_lock(&g_lock);
	if (!valid(device)) {
		pthread_mutex_unlock(&g_lock);
		return HID_UART_INVALID_DEVICE_OBJECT;
	}
	if (!buffer || numBytesToRead < 0) {
		pthread_mutex_unlock(&g_lock);
		return HID_UART_INVALID_PARAMETER;
	}
	if (g_download_pending) {
		g_download_pending = 0;
		send_download();
	}
	int n = (size_t)numBytesToRead <= g_rx_len ? numBytesToRead : (int)g_rx_len;
	memcpy(buffer, g_rx, n);
	memmove(g_rx, g_rx + n, g_rx_len - n);
	g_rx_len -= n;
	int wait = g_read_timeout;
	pthread_mutex_unlock(&g_lock);
	if (numBytesRead)
		*numBytesRead = n;
	if (n < numBytesToRead) {
		/* nothing more comes from the device: wait out the read timeout */
		const char *cap = getenv("PELLARIX_HID_READ_WAIT_MS");
		if (cap && *cap && atoi(cap) < wait)
			wait = atoi(cap);
		if (wait > 0)
			usleep((useconds_t)wait * 1000);
		return HID_UART_READ_TIMED_OUT;
	}
	return HID_UART_SUCCESS;
}

int HidUart_FlushBuffers(int device, int flushTransmit, int flushReceive)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (valid(device)) {
		if (flushReceive)
			g_rx_len = 0;
		(void)flushTransmit;
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

int HidUart_SetTimeouts(int device, int readTimeout, int writeTimeout)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (valid(device)) {
		g_read_timeout = readTimeout;
		g_write_timeout = writeTimeout;
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

int HidUart_SetUartConfig(int device, int baudRate, unsigned char dataBits, unsigned char parity,
			  unsigned char stopBits, unsigned char flowControl)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (valid(device)) {
		g_baud = baudRate;
		g_databits = dataBits;
		g_parity = parity;
		g_stopbits = stopBits;
		g_flow = flowControl;
		logf_("uart: %d baud, data bits code %d, parity %d, stop bits %d, flow %d", baudRate,
		      dataBits, parity, stopBits, flowControl);
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

int HidUart_GetUartConfig(int device, int *baudRate, unsigned char *dataBits, unsigned char *parity,
			  unsigned char *stopBits, unsigned char *flowControl)
{
	pthread_mutex_lock(&g_lock);
	int st = HID_UART_INVALID_DEVICE_OBJECT;
	if (valid(device)) {
		if (baudRate)
			*baudRate = g_baud;
		if (dataBits)
			*dataBits = g_databits;
		if (parity)
			*parity = g_parity;
		if (stopBits)
			*stopBits = g_stopbits;
		if (flowControl)
			*flowControl = g_flow;
		st = HID_UART_SUCCESS;
	}
	pthread_mutex_unlock(&g_lock);
	return st;
}

/* deviceNum is the device index.  options: 1 VID, 2 PID,
 * 3 path, 4 serial, 5 manufacturer, 6 product.  The text is written into the caller's string
 * buffer, at most as many characters as that string holds. */
int HidUart_GetString(int deviceNum, unsigned short vid, unsigned short pid, char *deviceString, int options)
{
	(void)vid;
	(void)pid;
	if (!deviceString)
		return HID_UART_INVALID_PARAMETER;
	if (device_absent() || deviceNum != 0)
		return HID_UART_DEVICE_NOT_FOUND;
	pthread_mutex_lock(&g_lock);
	load_data();
	char text[128];
	switch (options) {
	case 1: snprintf(text, sizeof text, "10C4"); break;
	case 2: snprintf(text, sizeof text, "EA80"); break;
	case 3: snprintf(text, sizeof text, "stand-in:0"); break;
	case 4: snprintf(text, sizeof text, "%02d%02d%04d", g_data->version, g_data->year, g_data->serial); break;
	case 5: snprintf(text, sizeof text, "Stand-in"); break;
	case 6: snprintf(text, sizeof text, "SLM %s HID USB-to-UART (stand-in)", g_data->device); break;
	default:
		pthread_mutex_unlock(&g_lock);
		return HID_UART_INVALID_PARAMETER;
	}
	pthread_mutex_unlock(&g_lock);
	size_t room = strlen(deviceString);
	size_t n = strlen(text);
	if (n > room)
		n = room;
	memcpy(deviceString, text, n);
	if (n < room)
		deviceString[n] = 0;
	return HID_UART_SUCCESS;
}

int HidUart_GetAttributes(int deviceNum, short vid, unsigned short pid, int *deviceVid,
			  int *devicePid, int *deviceReleaseNumber)
{
	(void)vid;
	(void)pid;
	if (device_absent() || deviceNum != 0)
		return HID_UART_DEVICE_NOT_FOUND;
	if (deviceVid)
		*deviceVid = 0x10C4;
	if (devicePid)
		*devicePid = 0xEA80;
	if (deviceReleaseNumber)
		*deviceReleaseNumber = 0x0100;
	return HID_UART_SUCCESS;
}
