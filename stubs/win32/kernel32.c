/*
 * kernel32.c - a stand-in for the Windows kernel32 serial-port and INI-file
 * functions, for running the programs under Mono on Linux.
 *
 * Built as libkernel32.so and loaded with LD_PRELOAD, so that the managed
 * DllImport("kernel32.dll") calls land here.
 *
 * Serial ports: "\\.\COMn" opens the file COMn in the folder named by the
 * environment variable COMMCHK_PORT_DIR (a socat pty link), raw, non-blocking
 * and exclusive (flock). Handles are small numbers from a table, never reused;
 * a call on an unknown or closed handle returns 0 and touches nothing.
 * A pty has no modem lines: there the port acts as a loopback plug, CTS
 * following this handle's RTS, DSR and RLSD following its DTR.
 *
 * INI files: "[Section]" and "key=value" lines, names case-insensitive,
 * '\' in paths read as '/'.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/file.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

#define INVALID_HANDLE_VALUE ((intptr_t)-1)

typedef struct {
	uint32_t DCBlength, BaudRate, fBitFields;
	uint16_t wReserved, XonLim, XoffLim;
	uint8_t ByteSize, Parity, StopBits;
	char XonChar, XoffChar, ErrorChar, EofChar, EvtChar;
	uint16_t wReserved1;
} DCB;
typedef char dcb_is_28_bytes[sizeof(DCB) == 28 ? 1 : -1];

typedef struct {
	uint32_t fBitFields, cbInQue, cbOutQue;
} COMSTAT;

typedef struct {
	uint32_t ReadIntervalTimeout, ReadTotalTimeoutMultiplier, ReadTotalTimeoutConstant;
	uint32_t WriteTotalTimeoutMultiplier, WriteTotalTimeoutConstant;
} COMMTIMEOUTS;

/* DCB fBitFields */
#define F_OUTX_CTS_FLOW 0x0004
#define F_DTR_CONTROL   0x0030
#define F_OUTX          0x0100
#define F_INX           0x0200
#define F_RTS_CONTROL   0x3000
#define RTS_HANDSHAKE   0x2000

/* GetCommModemStatus */
#define MS_CTS_ON  0x10
#define MS_DSR_ON  0x20
#define MS_RING_ON 0x40
#define MS_RLSD_ON 0x80

/* ---- handle table ---- */

typedef struct {
	int fd;
	int closed;
	int users;                 /* calls in progress; the fd is closed when the last ends */
	int rts, dtr;              /* remembered lines, the loopback plug of a pty */
	COMMTIMEOUTS timeouts;
} Port;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Port **ports;           /* ports[h - 1]; entries are never freed or reused */
static size_t nports, capports;

static Port *acquire(intptr_t h)
{
	Port *p = NULL;

	pthread_mutex_lock(&lock);
	if (h >= 1 && (size_t)h <= nports && !ports[h - 1]->closed) {
		p = ports[h - 1];
		p->users++;
	}
	pthread_mutex_unlock(&lock);
	return p;
}

static void release(Port *p)
{
	pthread_mutex_lock(&lock);
	if (--p->users == 0 && p->closed)
		close(p->fd);
	pthread_mutex_unlock(&lock);
}

static intptr_t add_port(int fd)
{
	Port *p = calloc(1, sizeof *p);
	intptr_t h = INVALID_HANDLE_VALUE;

	if (!p)
		return h;
	p->fd = fd;
	pthread_mutex_lock(&lock);
	if (nports == capports) {
		size_t cap = capports ? capports * 2 : 16;
		Port **np = realloc(ports, cap * sizeof *np);
		if (np) {
			ports = np;
			capports = cap;
		}
	}
	if (nports < capports) {
		ports[nports++] = p;
		h = (intptr_t)nports;
	}
	pthread_mutex_unlock(&lock);
	if (h == INVALID_HANDLE_VALUE)
		free(p);
	return h;
}

static long long now_ms(void)
{
	struct timespec ts;
	clock_gettime(CLOCK_MONOTONIC, &ts);
	return ts.tv_sec * 1000LL + ts.tv_nsec / 1000000;
}

/* Waits for events on fd until the deadline; returns 0 once it has passed. */
static int wait_fd(int fd, short events, long long deadline)
{
	long long left = deadline - now_ms();
	struct pollfd pfd = { fd, events, 0 };

	if (left <= 0)
		return 0;
	if (left > 60000)
		left = 60000;
	if (poll(&pfd, 1, (int)left) < 0 && errno != EINTR)
		return 0;
	return 1;
}

/* ---- serial ports ---- */

intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security,
                    uint32_t disposition, uint32_t flags, intptr_t template_file)
{
	const char *dir = getenv("COMMCHK_PORT_DIR");
	const char *num;
	char path[4096];
	struct termios t;
	intptr_t h;
	int fd;

	(void)access; (void)share; (void)security; (void)disposition; (void)flags; (void)template_file;
	if (!dir || !name || strncmp(name, "\\\\.\\COM", 7) != 0)
		return INVALID_HANDLE_VALUE;
	num = name + 7;
	if (!*num || strspn(num, "0123456789") != strlen(num))
		return INVALID_HANDLE_VALUE;
	snprintf(path, sizeof path, "%s/COM%s", dir, num);

	fd = open(path, O_RDWR | O_NOCTTY | O_NONBLOCK);
	if (fd < 0)
		return INVALID_HANDLE_VALUE;
	if (flock(fd, LOCK_EX | LOCK_NB) != 0 || tcgetattr(fd, &t) != 0) {
		close(fd);
		return INVALID_HANDLE_VALUE;
	}
	cfmakeraw(&t);
	t.c_cflag |= CLOCAL | CREAD;
	tcsetattr(fd, TCSANOW, &t);

	h = add_port(fd);
	if (h == INVALID_HANDLE_VALUE)
		close(fd);
	return h;
}

intptr_t CreateFileA(const char *name, uint32_t access, uint32_t share, void *security,
                     uint32_t disposition, uint32_t flags, intptr_t template_file)
{
	return CreateFile(name, access, share, security, disposition, flags, template_file);
}

int CloseHandle(intptr_t h)
{
	int ok = 0;

	pthread_mutex_lock(&lock);
	if (h >= 1 && (size_t)h <= nports && !ports[h - 1]->closed) {
		Port *p = ports[h - 1];
		p->closed = 1;
		if (p->users == 0)
			close(p->fd);
		ok = 1;
	}
	pthread_mutex_unlock(&lock);
	return ok;
}

static const struct { uint32_t baud; speed_t speed; } speeds[] = {
	{ 50, B50 }, { 75, B75 }, { 110, B110 }, { 134, B134 }, { 150, B150 }, { 200, B200 },
	{ 300, B300 }, { 600, B600 }, { 1200, B1200 }, { 1800, B1800 }, { 2400, B2400 },
	{ 4800, B4800 }, { 9600, B9600 }, { 19200, B19200 }, { 38400, B38400 },
	{ 57600, B57600 }, { 115200, B115200 }, { 230400, B230400 }, { 460800, B460800 },
	{ 921600, B921600 },
};
#define NSPEEDS (sizeof speeds / sizeof speeds[0])

/* Drives RTS/DTR on a real tty; a pty has no modem lines and only remembers them. */
static void set_line(Port *p, int bit, int on)
{
	if (bit == TIOCM_RTS)
		p->rts = on;
	else
		p->dtr = on;
	ioctl(p->fd, on ? TIOCMBIS : TIOCMBIC, &bit);
}

int SetCommState(intptr_t h, const DCB *dcb)
{
	Port *p = acquire(h);
	struct termios t;
	uint32_t bits;
	size_t i;
	int ok = 0;

	if (!p)
		return 0;
	if (!dcb || tcgetattr(p->fd, &t) != 0)
		goto out;
	bits = dcb->fBitFields;

	for (i = 0; i < NSPEEDS; i++)
		if (speeds[i].baud == dcb->BaudRate) {
			cfsetispeed(&t, speeds[i].speed);
			cfsetospeed(&t, speeds[i].speed);
		}
	/* a speed termios has no name for keeps the current one */

	t.c_cflag &= ~(CSIZE | PARENB | PARODD | CSTOPB | CRTSCTS);
#ifdef CMSPAR
	t.c_cflag &= ~CMSPAR;
#endif
	switch (dcb->ByteSize) {
	case 5: t.c_cflag |= CS5; break;
	case 6: t.c_cflag |= CS6; break;
	case 7: t.c_cflag |= CS7; break;
	case 8: t.c_cflag |= CS8; break;
	default: goto out;         /* 4 data bits: termios has none */
	}
	switch (dcb->Parity) {
	case 0: break;
	case 1: t.c_cflag |= PARENB | PARODD; break;
	case 2: t.c_cflag |= PARENB; break;
#ifdef CMSPAR
	case 3: t.c_cflag |= PARENB | PARODD | CMSPAR; break;
	case 4: t.c_cflag |= PARENB | CMSPAR; break;
#else
	case 3: case 4: t.c_cflag |= PARENB; break;
#endif
	default: goto out;
	}
	switch (dcb->StopBits) {
	case 0: break;
	case 1: case 2: t.c_cflag |= CSTOPB; break;
	default: goto out;
	}

	t.c_iflag &= ~(IXON | IXOFF | IXANY);
	if (bits & F_OUTX)
		t.c_iflag |= IXON;
	if (bits & F_INX)
		t.c_iflag |= IXOFF;
	t.c_cc[VSTART] = (cc_t)dcb->XonChar;
	t.c_cc[VSTOP] = (cc_t)dcb->XoffChar;
	if ((bits & F_RTS_CONTROL) == RTS_HANDSHAKE || (bits & F_OUTX_CTS_FLOW))
		t.c_cflag |= CRTSCTS;

	/* A pty keeps 8 data bits and no parity whatever is asked, and glibc
	   then reports EINVAL though the rest took effect: the answer is ignored. */
	tcsetattr(p->fd, TCSANOW, &t);
	set_line(p, TIOCM_RTS, (bits & F_RTS_CONTROL) != 0);
	set_line(p, TIOCM_DTR, (bits & F_DTR_CONTROL) != 0);
	ok = 1;
out:
	release(p);
	return ok;
}

int GetCommState(intptr_t h, DCB *dcb)
{
	Port *p = acquire(h);
	struct termios t;
	speed_t speed;
	size_t i;
	int ok = 0;

	if (!p)
		return 0;
	if (!dcb || tcgetattr(p->fd, &t) != 0)
		goto out;
	memset(dcb, 0, sizeof *dcb);
	dcb->DCBlength = sizeof *dcb;
	speed = cfgetospeed(&t);
	for (i = 0; i < NSPEEDS; i++)
		if (speeds[i].speed == speed)
			dcb->BaudRate = speeds[i].baud;

	dcb->fBitFields = 1;       /* fBinary */
	if (t.c_cflag & PARENB)
		dcb->fBitFields |= 0x2;
	if (t.c_cflag & CRTSCTS)
		dcb->fBitFields |= F_OUTX_CTS_FLOW | RTS_HANDSHAKE;
	else if (p->rts)
		dcb->fBitFields |= 0x1000;
	if (p->dtr)
		dcb->fBitFields |= 0x0010;
	if (t.c_iflag & IXON)
		dcb->fBitFields |= F_OUTX;
	if (t.c_iflag & IXOFF)
		dcb->fBitFields |= F_INX;

	switch (t.c_cflag & CSIZE) {
	case CS5: dcb->ByteSize = 5; break;
	case CS6: dcb->ByteSize = 6; break;
	case CS7: dcb->ByteSize = 7; break;
	default: dcb->ByteSize = 8; break;
	}
	if (t.c_cflag & PARENB) {
		dcb->Parity = (t.c_cflag & PARODD) ? 1 : 2;
#ifdef CMSPAR
		if (t.c_cflag & CMSPAR)
			dcb->Parity += 2;
#endif
	}
	dcb->StopBits = (t.c_cflag & CSTOPB) ? 2 : 0;
	dcb->XonChar = (char)t.c_cc[VSTART];
	dcb->XoffChar = (char)t.c_cc[VSTOP];
	ok = 1;
out:
	release(p);
	return ok;
}

int GetCommTimeouts(intptr_t h, COMMTIMEOUTS *timeouts)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	if (timeouts)
		*timeouts = p->timeouts;
	release(p);
	return timeouts != NULL;
}

int SetCommTimeouts(intptr_t h, const COMMTIMEOUTS *timeouts)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	if (timeouts)
		p->timeouts = *timeouts;
	release(p);
	return timeouts != NULL;
}

int SetupComm(intptr_t h, uint32_t in_queue, uint32_t out_queue)
{
	Port *p = acquire(h);

	(void)in_queue; (void)out_queue;
	if (!p)
		return 0;
	release(p);
	return 1;
}

int PurgeComm(intptr_t h, uint32_t flags)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	if (flags & 4)             /* PURGE_TXCLEAR */
		tcflush(p->fd, TCOFLUSH);
	if (flags & 8)             /* PURGE_RXCLEAR */
		tcflush(p->fd, TCIFLUSH);
	release(p);
	return 1;
}

int ClearCommError(intptr_t h, uint32_t *errors, COMSTAT *stat)
{
	Port *p = acquire(h);
	int in = 0, out = 0;

	if (!p)
		return 0;
	if (ioctl(p->fd, FIONREAD, &in) != 0)
		in = 0;
	if (ioctl(p->fd, TIOCOUTQ, &out) != 0)
		out = 0;
	if (errors)
		*errors = 0;
	if (stat) {
		stat->fBitFields = 0;
		stat->cbInQue = (uint32_t)in;
		stat->cbOutQue = (uint32_t)out;
	}
	release(p);
	return 1;
}

int EscapeCommFunction(intptr_t h, uint32_t func)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	switch (func) {
	case 3: set_line(p, TIOCM_RTS, 1); break;   /* SETRTS */
	case 4: set_line(p, TIOCM_RTS, 0); break;   /* CLRRTS */
	case 5: set_line(p, TIOCM_DTR, 1); break;   /* SETDTR */
	case 6: set_line(p, TIOCM_DTR, 0); break;   /* CLRDTR */
	}
	release(p);
	return 1;
}

int GetCommModemStatus(intptr_t h, uint32_t *status)
{
	Port *p = acquire(h);
	uint32_t s = 0;
	int m;

	if (!p)
		return 0;
	if (ioctl(p->fd, TIOCMGET, &m) == 0) {
		if (m & TIOCM_CTS) s |= MS_CTS_ON;
		if (m & TIOCM_DSR) s |= MS_DSR_ON;
		if (m & TIOCM_RI)  s |= MS_RING_ON;
		if (m & TIOCM_CD)  s |= MS_RLSD_ON;
	} else {                   /* pty: a loopback plug */
		if (p->rts) s |= MS_CTS_ON;
		if (p->dtr) s |= MS_DSR_ON | MS_RLSD_ON;
	}
	if (status)
		*status = s;
	release(p);
	return status != NULL;
}

/* A read returns once n bytes have come or the total timeout has passed;
   a zero total timeout returns what is already there. */
int ReadFile(intptr_t h, void *buf, uint32_t n, uint32_t *nread, void *overlapped)
{
	Port *p = acquire(h);
	long long deadline;
	uint32_t got = 0;

	(void)overlapped;
	if (!p)
		return 0;
	deadline = now_ms() + (long long)p->timeouts.ReadTotalTimeoutMultiplier * n
	           + p->timeouts.ReadTotalTimeoutConstant;
	while (buf && got < n) {
		ssize_t r = read(p->fd, (char *)buf + got, n - got);
		if (r > 0)
			got += (uint32_t)r;
		else if (r == 0 || (errno != EAGAIN && errno != EINTR))
			break;
		else if (!wait_fd(p->fd, POLLIN, deadline))
			break;
	}
	if (nread)
		*nread = got;
	release(p);
	return 1;
}

/* A write puts out every byte unless the total write timeout passes first. */
int WriteFile(intptr_t h, const void *buf, uint32_t n, uint32_t *written, void *overlapped)
{
	Port *p = acquire(h);
	long long deadline;
	uint32_t put = 0;

	(void)overlapped;
	if (!p)
		return 0;
	deadline = now_ms() + (long long)p->timeouts.WriteTotalTimeoutMultiplier * n
	           + p->timeouts.WriteTotalTimeoutConstant;
	while (buf && put < n) {
		ssize_t r = write(p->fd, (const char *)buf + put, n - put);
		if (r > 0)
			put += (uint32_t)r;
		else if (r == 0 || (errno != EAGAIN && errno != EINTR))
			break;
		else if (!wait_fd(p->fd, POLLOUT, deadline))
			break;
	}
	if (written)
		*written = put;
	release(p);
	return 1;
}

int SetCommBreak(intptr_t h)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	ioctl(p->fd, TIOCSBRK);
	release(p);
	return 1;
}

int ClearCommBreak(intptr_t h)
{
	Port *p = acquire(h);

	if (!p)
		return 0;
	ioctl(p->fd, TIOCCBRK);
	release(p);
	return 1;
}

/* ---- INI files ---- */

static char *unix_path(const char *path)
{
	char *s = strdup(path), *c;

	for (c = s; c && *c; c++)
		if (*c == '\\')
			*c = '/';
	return s;
}

/* The whole file as a NUL-terminated string, or "" when it cannot be read. */
static char *read_all(const char *path)
{
	FILE *f = fopen(path, "rb");
	char *s = NULL;
	size_t len = 0, cap = 0, r;

	do {
		char *ns;
		cap = cap ? cap * 2 : 4096;
		if (!(ns = realloc(s, cap + 1)))
			break;
		s = ns;
		r = f ? fread(s + len, 1, cap - len, f) : 0;
		len += r;
	} while (f && len == cap);
	if (f)
		fclose(f);
	if (s)
		s[len] = '\0';
	return s;
}

/* Cuts the next line out of *text (ending at LF, CR dropped) and trims it. */
static char *next_line(char **text)
{
	char *line = *text, *end;

	if (!*line)
		return NULL;
	end = strchr(line, '\n');
	*text = end ? end + 1 : line + strlen(line);
	if (end)
		*end = '\0';
	while (isspace((unsigned char)*line))
		line++;
	end = line + strlen(line);
	while (end > line && isspace((unsigned char)end[-1]))
		*--end = '\0';
	return line;
}

/* "[name]" gives name (trimmed, in place), anything else NULL. */
static char *section_name(char *line)
{
	char *end;

	if (line[0] != '[' || !(end = strchr(line, ']')))
		return NULL;
	*end = '\0';
	line++;
	while (isspace((unsigned char)*line))
		line++;
	while (end > line && isspace((unsigned char)end[-1]))
		*--end = '\0';
	return line;
}

/* "key = value" splits (in place) into key and *value; anything else NULL. */
static char *key_name(char *line, char **value)
{
	char *eq = strchr(line, '='), *end = eq;

	if (!eq || line[0] == ';' || line[0] == '[')
		return NULL;
	*eq = '\0';
	while (end > line && isspace((unsigned char)end[-1]))
		*--end = '\0';
	for (*value = eq + 1; isspace((unsigned char)**value); (*value)++)
		;
	return line;
}

uint32_t GetPrivateProfileString(const char *section, const char *key, const char *def,
                                 char *buf, uint32_t size, const char *file)
{
	char *path, *text, *rest, *line, *name, *value;
	const char *found = def ? def : "";
	int in_section = 0;
	size_t len;

	if (!buf || size == 0)
		return 0;
	path = file ? unix_path(file) : NULL;
	text = path ? read_all(path) : NULL;
	for (rest = text; section && key && rest && (line = next_line(&rest)); ) {
		if ((name = section_name(line)))
			in_section = strcasecmp(name, section) == 0;
		else if (in_section && (name = key_name(line, &value)) && strcasecmp(name, key) == 0) {
			found = value;
			break;
		}
	}
	len = strlen(found);
	if (len > size - 1)
		len = size - 1;
	memcpy(buf, found, len);
	buf[len] = '\0';
	free(text);
	free(path);
	return (uint32_t)len;
}

uint32_t GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                  char *buf, uint32_t size, const char *file)
{
	return GetPrivateProfileString(section, key, def, buf, size, file);
}

/* Rewrites the file with key set to value (or removed when value is NULL).
   A new key goes at the end of its section, before the blank lines there. */
int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
	char *path, *text, *rest, *line, *copy, *name, *v;
	int in_section = 0, done = (value == NULL), blanks = 0;
	FILE *f = NULL;

	if (!section || !key || !file)
		return 0;
	path = unix_path(file);
	text = path ? read_all(path) : NULL;
	if (text)
		f = fopen(path, "w");
	for (rest = text; f && (line = next_line(&rest)); ) {
		if (!*line) {
			blanks++;
			continue;
		}
		if (!(copy = strdup(line)))
			break;
		if ((name = section_name(copy))) {
			if (in_section && !done) {
				fprintf(f, "%s=%s\n", key, value);
				done = 1;
			}
			in_section = strcasecmp(name, section) == 0;
		} else if (in_section && (name = key_name(copy, &v)) && strcasecmp(name, key) == 0) {
			if (!done)     /* the old line goes, its key's spelling stays */
				fprintf(f, "%s=%s\n", name, value);
			done = 1;
			free(copy);
			continue;
		}
		free(copy);
		for (; blanks > 0; blanks--)
			fputc('\n', f);
		fprintf(f, "%s\n", line);
	}
	if (f && !done) {
		if (!in_section)
			fprintf(f, "%s[%s]\n", ftell(f) > 0 ? "\n" : "", section);
		fprintf(f, "%s=%s\n", key, value);
	}
	free(text);
	free(path);
	return f && fclose(f) == 0;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
	return WritePrivateProfileString(section, key, value, file);
}
