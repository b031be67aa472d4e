/*
 * Stand-in for kernel32.dll, not part of the program: the seven Win32 serial calls that the
 * RS232C class declares, done on a POSIX serial device with termios so that the program runs
 * where Windows is not. Mono reaches it through the dllmap in src/App.config.
 * Build: gcc -shared -fPIC -o libkernel32.so kernel32.c
 */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

typedef struct {
    int32_t DCBlength, BaudRate, fBitFields;
    int16_t wReserved, XonLim, XoffLim;
    uint8_t ByteSize, Parity, StopBits, XonChar, XoffChar, ErrorChar, EofChar, EvtChar;
    int16_t wReserved2;
} DCB;

typedef struct {
    int32_t ReadIntervalTimeout, ReadTotalTimeoutMultiplier, ReadTotalTimeoutConstant,
        WriteTotalTimeoutMultiplier, WriteTotalTimeoutConstant;
} COMMTIMEOUTS;

_Static_assert(sizeof(DCB) == 28, "DCB must match the 28-byte Structure");

#define MAX_HANDLES 1024
static COMMTIMEOUTS timeouts[MAX_HANDLES];

static const struct { int32_t rate; speed_t speed; } rates[] = {
    {110, B110}, {300, B300}, {600, B600}, {1200, B1200}, {2400, B2400}, {4800, B4800},
    {9600, B9600}, {19200, B19200}, {38400, B38400}, {57600, B57600}, {115200, B115200},
};
#define RATE_COUNT (sizeof rates / sizeof rates[0])

/* COMn goes to the path in the environment variable of that name, else to /dev/ttyS(n-1). */
int CreateFileA(const char *name, int access, int share, void *security, int disposition,
                int flags, void *template_file)
{
    char path[64];
    const char *mapped = getenv(name);
    if (mapped == NULL) {
        if (strncmp(name, "COM", 3) != 0 || atoi(name + 3) < 1) return -1;
        snprintf(path, sizeof path, "/dev/ttyS%d", atoi(name + 3) - 1);
        mapped = path;
    }
    int fd = open(mapped, O_RDWR | O_NOCTTY);
    if (fd < 0) return -1;
    struct termios tio;
    if (tcgetattr(fd, &tio) == 0) {
        cfmakeraw(&tio);
        tio.c_cflag |= CLOCAL | CREAD;
        tcsetattr(fd, TCSANOW, &tio);
    }
    if (fd < MAX_HANDLES) memset(&timeouts[fd], 0, sizeof timeouts[fd]);
    return fd;
}

int GetCommState(int handle, DCB *dcb)
{
    struct termios tio;
    if (tcgetattr(handle, &tio) != 0) return 0;
    memset(dcb, 0, sizeof *dcb);
    dcb->DCBlength = sizeof *dcb;
    for (size_t i = 0; i < RATE_COUNT; i++)
        if (rates[i].speed == cfgetospeed(&tio)) dcb->BaudRate = rates[i].rate;
    switch (tio.c_cflag & CSIZE) {
    case CS5: dcb->ByteSize = 5; break;
    case CS6: dcb->ByteSize = 6; break;
    case CS7: dcb->ByteSize = 7; break;
    default: dcb->ByteSize = 8; break;
    }
    dcb->Parity = (tio.c_cflag & PARENB) ? ((tio.c_cflag & PARODD) ? 1 : 2) : 0;
    dcb->StopBits = (tio.c_cflag & CSTOPB) ? 2 : 0;
    dcb->fBitFields = 1; /* fBinary */
    dcb->XonChar = 17;
    dcb->XoffChar = 19;
    return 1;
}

int SetCommState(int handle, DCB *dcb)
{
    static const tcflag_t sizes[] = {CS5, CS6, CS7, CS8};
    struct termios tio;
    speed_t speed = 0;
    if (tcgetattr(handle, &tio) != 0 || dcb->XonChar == dcb->XoffChar) return 0;
    for (size_t i = 0; i < RATE_COUNT; i++)
        if (rates[i].rate == dcb->BaudRate) speed = rates[i].speed;
    if (speed == 0 || dcb->ByteSize < 5 || dcb->ByteSize > 8 || dcb->Parity > 2
        || (dcb->StopBits != 0 && dcb->StopBits != 2)) return 0;
    cfsetispeed(&tio, speed);
    cfsetospeed(&tio, speed);
    tio.c_cflag &= ~(CSIZE | PARENB | PARODD | CSTOPB);
    tio.c_cflag |= sizes[dcb->ByteSize - 5];
    if (dcb->Parity != 0) tio.c_cflag |= PARENB | (dcb->Parity == 1 ? PARODD : 0);
    if (dcb->StopBits == 2) tio.c_cflag |= CSTOPB;
    return tcsetattr(handle, TCSANOW, &tio) == 0;
}

int SetCommTimeouts(int handle, COMMTIMEOUTS *commTimeouts)
{
    if (handle < 0 || handle >= MAX_HANDLES) return 0;
    timeouts[handle] = *commTimeouts;
    return 1;
}

int ReadFile(int handle, char *buffer, int count, int *countRead, void *overlapped)
{
    if (handle < 0 || handle >= MAX_HANDLES) return 0;
    struct pollfd waiting = {handle, POLLIN, 0};
    int wait = timeouts[handle].ReadTotalTimeoutMultiplier * count
               + timeouts[handle].ReadTotalTimeoutConstant;
    *countRead = 0;
    int ready;
    do ready = poll(&waiting, 1, wait); /* Mono's signals interrupt waits that Windows does not */
    while (ready < 0 && errno == EINTR);
    if (ready < 0) return 0;
    if (ready == 0) return 1;
    ssize_t got;
    do got = read(handle, buffer, count);
    while (got < 0 && errno == EINTR);
    if (got < 0) return 0;
    *countRead = (int)got;
    return 1;
}

int WriteFile(int handle, const char *buffer, int count, int *countWritten, void *overlapped)
{
    ssize_t put;
    do put = write(handle, buffer, count);
    while (put < 0 && errno == EINTR);
    if (put < 0) return 0;
    *countWritten = (int)put;
    return 1;
}

int CloseHandle(int handle)
{
    return close(handle) == 0;
}
