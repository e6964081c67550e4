/*
 * Stand-in for Silicon Labs' HID-to-UART driver library (libslabhidtouart.so /
 * SLABHIDtoUART.dll), which cannot be had here. It offers the functions
 * TeldaLor.PcLink.SiliconLabHIDConnection calls and carries the UART bytes to the meter
 * stand-in over a unix socket: $TELDALOR_HID_SOCKET, or /tmp/teldalor-hid-meter.sock.
 * There is one bridge, VID 10C4 PID EA80, present while that socket exists.
 */
#include <errno.h>
#include <poll.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <sys/stat.h>
#include <sys/un.h>
#include <time.h>
#include <unistd.h>

#define HID_UART_SUCCESS 0x00
#define HID_UART_DEVICE_NOT_FOUND 0x01
#define HID_UART_INVALID_HANDLE 0x02
#define HID_UART_READ_ERROR 0x10
#define HID_UART_WRITE_ERROR 0x11
#define HID_UART_READ_TIMED_OUT 0x12

#define BRIDGE_VID 0x10C4
#define BRIDGE_PID 0xEA80

typedef struct {
    int fd;
    unsigned int readTimeout, writeTimeout, baudRate;
} bridge;

static const char *socket_path(void)
{
    const char *p = getenv("TELDALOR_HID_SOCKET");
    return p && *p ? p : "/tmp/teldalor-hid-meter.sock";
}

static int matches(unsigned short vid, unsigned short pid)
{
    return (vid == 0 || vid == BRIDGE_VID) && (pid == 0 || pid == BRIDGE_PID);
}

int HidUart_GetNumDevices(unsigned int *numDevices, unsigned short vid, unsigned short pid)
{
    struct stat st;
    *numDevices = matches(vid, pid) && stat(socket_path(), &st) == 0 && S_ISSOCK(st.st_mode) ? 1 : 0;
    return HID_UART_SUCCESS;
}

int HidUart_Open(void **device, unsigned int deviceNum, unsigned short vid, unsigned short pid)
{
    struct sockaddr_un addr;
    int fd;
    if (deviceNum != 0 || !matches(vid, pid)) return HID_UART_DEVICE_NOT_FOUND;
    fd = socket(AF_UNIX, SOCK_STREAM, 0);
    if (fd < 0) return HID_UART_DEVICE_NOT_FOUND;
    memset(&addr, 0, sizeof addr);
    addr.sun_family = AF_UNIX;
    strncpy(addr.sun_path, socket_path(), sizeof addr.sun_path - 1);
    if (connect(fd, (struct sockaddr *)&addr, sizeof addr) != 0) {
        close(fd);
        return HID_UART_DEVICE_NOT_FOUND;
    }
    bridge *b = calloc(1, sizeof *b);
    b->fd = fd;
    b->readTimeout = 1000;
    b->writeTimeout = 1000;
    b->baudRate = 115200;
    *device = b;
    return HID_UART_SUCCESS;
}

int HidUart_Close(void *device)
{
    bridge *b = device;
    if (!b) return HID_UART_INVALID_HANDLE;
    close(b->fd);
    free(b);
    return HID_UART_SUCCESS;
}

int HidUart_SetUartConfig(void *device, unsigned int baudRate, unsigned char dataBits,
                          unsigned char parity, unsigned char stopBits, unsigned char flowControl)
{
    bridge *b = device;
    (void)dataBits; (void)parity; (void)stopBits; (void)flowControl;
    if (!b) return HID_UART_INVALID_HANDLE;
    b->baudRate = baudRate;
    return HID_UART_SUCCESS;
}

int HidUart_SetTimeouts(void *device, unsigned int readTimeout, unsigned int writeTimeout)
{
    bridge *b = device;
    if (!b) return HID_UART_INVALID_HANDLE;
    b->readTimeout = readTimeout;
    b->writeTimeout = writeTimeout;
    return HID_UART_SUCCESS;
}

int HidUart_FlushBuffers(void *device, int flushTransmit, int flushReceive)
{
    bridge *b = device;
    unsigned char junk[256];
    (void)flushTransmit;
    if (!b) return HID_UART_INVALID_HANDLE;
    if (flushReceive)
        while (recv(b->fd, junk, sizeof junk, MSG_DONTWAIT) > 0) { }
    return HID_UART_SUCCESS;
}

int HidUart_Write(void *device, unsigned char *buffer, unsigned int numBytesToWrite, unsigned int *numBytesWritten)
{
    bridge *b = device;
    ssize_t n;
    *numBytesWritten = 0;
    if (!b) return HID_UART_INVALID_HANDLE;
    n = send(b->fd, buffer, numBytesToWrite, MSG_NOSIGNAL);
    if (n < 0) return HID_UART_WRITE_ERROR;
    *numBytesWritten = (unsigned int)n;
    return HID_UART_SUCCESS;
}

static long now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000L + t.tv_nsec / 1000000L;
}

/* Waits up to the read timeout for numBytesToRead bytes, as the real library does. */
int HidUart_Read(void *device, unsigned char *buffer, unsigned int numBytesToRead, unsigned int *numBytesRead)
{
    bridge *b = device;
    long end;
    *numBytesRead = 0;
    if (!b) return HID_UART_INVALID_HANDLE;
    end = now_ms() + b->readTimeout;
    while (*numBytesRead < numBytesToRead) {
        struct pollfd p = { b->fd, POLLIN, 0 };
        long left = end - now_ms();
        ssize_t n;
        if (left <= 0 || poll(&p, 1, (int)left) <= 0) return HID_UART_READ_TIMED_OUT;
        n = recv(b->fd, buffer + *numBytesRead, numBytesToRead - *numBytesRead, 0);
        if (n <= 0) return HID_UART_READ_ERROR;
        *numBytesRead += (unsigned int)n;
    }
    return HID_UART_SUCCESS;
}
