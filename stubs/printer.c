/* Stand-in for the printer maker's native library WoosimPrinter.dll, for Mono on Linux.
 * It keeps one connection to the printer, a serial port or a TCP socket, and one spool of
 * printer commands and text that PrintSpool writes to that connection. The printer behind it is
 * whatever is at the other end: a socat pseudo-terminal or a TCP listener on this machine.
 * Windows' port names map onto the working folder: "COM3:" opens ./COM3.
 * From OPEN to CLOSE, what the printer sends back is posted to this process's windows as the
 * registered message WOOSIM_PRT_OK: a one-byte answer code as WParam, or anything else (card
 * data) as WParam DATA with LParam pointing at the bytes, followed by zero bytes. */
#include <errno.h>
#include <fcntl.h>
#include <pthread.h>
#include <stdint.h>
#include <netdb.h>
#include <poll.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/socket.h>
#include <termios.h>
#include <unistd.h>

#define SUCCESS 1
#define SOCKET_ERROR -1
#define CONNECT_FAIL -2
#define ALREADY_CONNECTED -3
#define NOT_OPEN_THE_PORT -11
#define BUFFER_OVERFLOW -12
#define OPERATOR_ERROR -13
/* InitPrinter's codes, as OPEN_Click shows them */
#define ALREADY_OPENED -1
#define CANNOT_OPEN -2
#define CANNOT_CONFIGURE -3

/* the answers the printer sends, as Form1 names them */
#define ETX 3
#define EOT 4
#define ACK 6
#define NACK 21
#define MSR_FAIL 77
#define DATA 68
#define CAN 0x18

#define SPOOL_SIZE 65536
#define SLOTS 16
#define SLOT_SIZE 4096
#define HWND_BROADCAST 0xFFFF

uint32_t RegisterWindowMessageA(const char *name);
int PostMessageA(uintptr_t hwnd, uint32_t msg, uintptr_t wparam, intptr_t lparam);

static int conn = -1;
static unsigned char spool[SPOOL_SIZE];
static int spooled;
static pthread_t listener;
static volatile int stopping;
static unsigned char *slots;
static unsigned int next_slot;

static int append(const void *bytes, int n)
{
    if (conn < 0)
        return NOT_OPEN_THE_PORT;
    if (n < 0 || (n > 0 && !bytes))
        return OPERATOR_ERROR;
    if (n > SPOOL_SIZE - spooled)
        return BUFFER_OVERFLOW;
    memcpy(spool + spooled, bytes, n);
    spooled += n;
    return n;
}

static int write_all(const unsigned char *bytes, int n)
{
    int done = 0;
    while (done < n) {
        ssize_t w = write(conn, bytes + done, n - done);
        if (w < 0 && errno == EINTR)
            continue;
        if (w <= 0)
            return SOCKET_ERROR;
        done += w;
    }
    return done;
}

/* Memory for card data below 2^31: a posted LParam reaches Mono's window as 32 bits. The slots are
 * used in turn, so a slot is written again only after fifteen more messages, by which time the form
 * has read it. */
static unsigned char *low_memory(void)
{
    uintptr_t at;
    for (at = 0x10000000; at < 0x80000000u; at += 0x1000000) {
        void *p = mmap((void *)at, SLOTS * SLOT_SIZE, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_FIXED_NOREPLACE, -1, 0);
        if (p == (void *)at)
            return p;
        if (p != MAP_FAILED)
            munmap(p, SLOTS * SLOT_SIZE);
    }
    return NULL;
}

static void *listen_to_printer(void *connection)
{
    int fd = (intptr_t)connection;
    unsigned char answer[SLOT_SIZE - 4];
    uint32_t msg = RegisterWindowMessageA("WOOSIM_PRT_OK");
    while (!stopping) {
        struct pollfd p = {fd, POLLIN, 0};
        if (poll(&p, 1, 100) <= 0)
            continue;
        ssize_t n = read(fd, answer, sizeof answer);
        if (n <= 0)
            break;
        if (n == 1 && (answer[0] == EOT || answer[0] == ETX || answer[0] == ACK || answer[0] == NACK || answer[0] == MSR_FAIL)) {
            PostMessageA(HWND_BROADCAST, msg, answer[0], 0);
        } else if (slots || (slots = low_memory())) {
            unsigned char *slot = slots + SLOT_SIZE * (next_slot++ % SLOTS);
            memset(slot, 0, SLOT_SIZE);
            memcpy(slot, answer, n);
            PostMessageA(HWND_BROADCAST, msg, DATA, (intptr_t)slot);
        }
    }
    return NULL;
}

static int connected(int fd)
{
    conn = fd;
    spooled = 0;
    stopping = 0;
    pthread_create(&listener, NULL, listen_to_printer, (void *)(intptr_t)fd);
    return SUCCESS;
}

/* Windows names map onto the working folder: "COM3:" is ./COM3 and "\woosim.bmp" (from the drive
 * root) is ./woosim.bmp. Gives 0 for an empty or too long name. */
static int local_path(const char *windows, char *path, size_t size)
{
    size_t i;
    if (!windows || !*windows || strlen(windows) >= size - 2)
        return 0;
    if (windows[1] == ':')
        windows += 2;
    while (*windows == '\\' || *windows == '/')
        windows++;
    snprintf(path, size, "./%s", windows);
    for (i = 0; path[i]; i++)
        if (path[i] == '\\')
            path[i] = '/';
    if (path[i - 1] == ':')
        path[i - 1] = 0;
    return 1;
}

static speed_t speed_of(int baud)
{
    switch (baud) {
    case 9600: return B9600;
    case 19200: return B19200;
    case 38400: return B38400;
    case 57600: return B57600;
    case 115200: return B115200;
    }
    return 0;
}

int InitPrinter(const char *port, int baud, int protocol)
{
    char path[256];
    struct termios tio;
    speed_t speed = speed_of(baud);
    if (conn >= 0)
        return ALREADY_OPENED;
    if (!local_path(port, path, sizeof path))
        return CANNOT_OPEN;
    int fd = open(path, O_RDWR | O_NOCTTY);
    if (fd < 0)
        return CANNOT_OPEN;
    if (!speed || tcgetattr(fd, &tio) != 0) {
        close(fd);
        return CANNOT_CONFIGURE;
    }
    cfmakeraw(&tio);
    cfsetspeed(&tio, speed);
    tio.c_cflag |= CLOCAL | CREAD;
    if (protocol)
        tio.c_cflag |= CRTSCTS;
    else
        tio.c_cflag &= ~CRTSCTS;
    if (tcsetattr(fd, TCSANOW, &tio) != 0) {
        close(fd);
        return CANNOT_CONFIGURE;
    }
    return connected(fd);
}

int InitWlanPrinter(const char *address, int port, int timeout, int protocol)
{
    char service[16];
    struct addrinfo hints = {0}, *found;
    int fd = -1;
    (void)protocol;
    if (conn >= 0)
        return ALREADY_CONNECTED;
    hints.ai_socktype = SOCK_STREAM;
    snprintf(service, sizeof service, "%d", port);
    if (!address || !*address || getaddrinfo(address, service, &hints, &found) != 0)
        return CONNECT_FAIL;
    fd = socket(found->ai_family, SOCK_STREAM, 0);
    if (fd < 0) {
        freeaddrinfo(found);
        return SOCKET_ERROR;
    }
    /* connect without blocking, and wait for it at most timeout ms */
    fcntl(fd, F_SETFL, O_NONBLOCK);
    int rc = connect(fd, found->ai_addr, found->ai_addrlen);
    freeaddrinfo(found);
    if (rc != 0 && errno == EINPROGRESS) {
        struct pollfd p = {fd, POLLOUT, 0};
        int error = 0;
        socklen_t len = sizeof error;
        rc = poll(&p, 1, timeout) == 1 && getsockopt(fd, SOL_SOCKET, SO_ERROR, &error, &len) == 0 && error == 0 ? 0 : -1;
    }
    if (rc != 0) {
        close(fd);
        return CONNECT_FAIL;
    }
    fcntl(fd, F_SETFL, 0);
    return connected(fd);
}

int ControlCommand(const unsigned char *cmd, int length)
{
    return append(cmd, length);
}

/* Font value &H1 is double height and &H2 double width (both may be set); they go to the printer
 * with emphasis as its print-mode command, ESC ! n, before the text. */
int SaveSpool(const char *text, int font, int emphasis)
{
    unsigned char mode[3] = {0x1B, 0x21, (font & 1 ? 0x10 : 0) | (font & 2 ? 0x20 : 0) | (emphasis ? 0x08 : 0)};
    int n = text ? strlen(text) : 0;
    if (conn < 0)
        return NOT_OPEN_THE_PORT;
    if (3 + n > SPOOL_SIZE - spooled)
        return BUFFER_OVERFLOW;
    append(mode, 3);
    append(text, n);
    return 3 + n;
}

static int le16(const unsigned char *p) { return p[0] | p[1] << 8; }
static int le32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | p[3] << 24; }

/* Reads an uncompressed 1-bit BMP and spools it as the raster bit-image command GS v 0, at x, y
 * (ESC $ and GS $, the page-mode positions). */
int BmpSaveSpool(const char *path, int x, int y)
{
    char name[256];
    int i, r, result = OPERATOR_ERROR;
    if (conn < 0)
        return NOT_OPEN_THE_PORT;
    if (!local_path(path, name, sizeof name))
        return OPERATOR_ERROR;
    FILE *f = fopen(name, "rb");
    if (!f)
        return OPERATOR_ERROR;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    unsigned char *file = size >= 62 ? malloc(size) : NULL, *out = NULL;
    if (file && fread(file, 1, size, f) == (size_t)size && file[0] == 'B' && file[1] == 'M' && le16(file + 28) == 1 && le32(file + 30) == 0) {
        long offset = le32(file + 10), palette = 14 + le32(file + 14);
        int width = le32(file + 18), height = le32(file + 22), rows = abs(height);
        long stride = (width + 31) / 32 * 4, bytes = (width + 7) / 8;
        if (width > 0 && width <= 0xFFFF * 8 && rows > 0 && rows <= 0xFFFF && palette + 8 <= size && offset >= 0 &&
            offset + stride * rows <= size && (out = malloc(16 + bytes * rows))) {
            /* which of the two palette colours print: the dark one */
            int dark0 = file[palette] * 114 + file[palette + 1] * 587 + file[palette + 2] * 299 < 128000;
            int dark1 = file[palette + 4] * 114 + file[palette + 5] * 587 + file[palette + 6] * 299 < 128000;
            unsigned char *o = out;
            *o++ = 0x1B, *o++ = 0x24, *o++ = x & 0xFF, *o++ = x >> 8 & 0xFF;
            *o++ = 0x1D, *o++ = 0x24, *o++ = y & 0xFF, *o++ = y >> 8 & 0xFF;
            *o++ = 0x1D, *o++ = 0x76, *o++ = 0x30, *o++ = 0;
            *o++ = bytes & 0xFF, *o++ = bytes >> 8, *o++ = rows & 0xFF, *o++ = rows >> 8;
            for (r = 0; r < rows; r++) {
                /* rows are stored bottom-up unless the height is negative */
                const unsigned char *row = file + offset + stride * (height > 0 ? rows - 1 - r : r);
                for (i = 0; i < bytes; i++) {
                    unsigned char mask = i == bytes - 1 && width % 8 ? 0xFF << (8 - width % 8) : 0xFF;
                    *o++ = ((dark1 ? row[i] : 0) | (dark0 ? ~row[i] : 0)) & mask;
                }
            }
            result = append(out, o - out);
        }
    }
    free(out);
    free(file);
    fclose(f);
    return result;
}

/* Spools a 1D bar code of the printer's type &H41..&H49 (GS k) with its module width (GS w),
 * height (GS h) and HRI below it or none (GS H), at xPos in a prtWidth by prtHeight page area. */
int BarcodeSaveSpool(int type, int barWidth, int barHeight, int hri, const char *data, int prtWidth, int prtHeight, int xPos)
{
    unsigned char out[300], *o = out;
    int n = data ? strlen(data) : 0;
    if (conn < 0)
        return NOT_OPEN_THE_PORT;
    if (type < 0x41 || type > 0x49 || n < 1 || n > 255 || barWidth < 1 || barWidth > 255 || barHeight < 1 || barHeight > 255)
        return OPERATOR_ERROR;
    *o++ = 0x1B, *o++ = 0x4C;
    *o++ = 0x1B, *o++ = 0x57, *o++ = 0, *o++ = 0, *o++ = 0, *o++ = 0;
    *o++ = prtWidth & 0xFF, *o++ = prtWidth >> 8 & 0xFF, *o++ = prtHeight & 0xFF, *o++ = prtHeight >> 8 & 0xFF;
    *o++ = 0x1B, *o++ = 0x24, *o++ = xPos & 0xFF, *o++ = xPos >> 8 & 0xFF;
    *o++ = 0x1D, *o++ = 0x77, *o++ = barWidth;
    *o++ = 0x1D, *o++ = 0x68, *o++ = barHeight;
    *o++ = 0x1D, *o++ = 0x48, *o++ = hri ? 2 : 0;
    *o++ = 0x1D, *o++ = 0x6B, *o++ = type, *o++ = n;
    memcpy(o, data, n);
    o += n;
    *o++ = 0x0C;
    return append(out, o - out);
}

int PrintSpool(int delete_spool)
{
    if (conn < 0)
        return NOT_OPEN_THE_PORT;
    int written = write_all(spool, spooled);
    if (delete_spool)
        spooled = 0;
    return written;
}

/* Asks the printer to read a card: ESC M with the tracks, 'B' for track 2 and 'C' for track 3
 * ('E', both, is what 2/3 Track spools). Form1 passes False for track 2 and True for track 3.
 * The card data comes back through the listener. */
void CardRead(int track3)
{
    unsigned char read_card[3] = {0x1B, 0x4D, track3 ? 'C' : 'B'};
    if (conn >= 0)
        write_all(read_card, 3);
}

/* Ends the printer's wait for a card. */
void CardCancel(void)
{
    unsigned char cancel = CAN;
    if (conn >= 0)
        write_all(&cancel, 1);
}

int ClosePrinter(void)
{
    if (conn < 0)
        return 0;
    stopping = 1;
    pthread_join(listener, NULL);
    close(conn);
    conn = -1;
    spooled = 0;
    return 1;
}
