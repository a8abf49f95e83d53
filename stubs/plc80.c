/*
 * Stand-in for an SCD80 PLC (a device that is not here). Opens a pseudo-terminal and links it as
 * COM<n> (n from the command line, 3 when absent) in the folder it runs in, so a program that opens
 * "COM<n>" there reaches it. Frames are 20 bytes: PLC id, command, block (low byte), 16 data bytes
 * and the XOR of bytes 0 to 18. It keeps an 8192-byte memory per PLC id, starting at zero:
 * read 0x0B / 0x1B (block + 256) answers with the 16 bytes of the block; write 0x0A / 0x1A stores
 * the 16 bytes and answers with byte 3 = 0xAA. Each frame it gets and sends is printed.
 * Before each reply it waits the time that the reply's 20 bytes (11 bits each) take on a real line
 * at the speed that the program set on the port, so a reply never comes sooner than a PLC's could.
 */
#define _XOPEN_SOURCE 600
#define _DEFAULT_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

static unsigned char mem[256][8192];
static char link_name[32];

static void fin(int sig)
{
    (void)sig;
    unlink(link_name);
    _exit(0);
}

static void print_frame(const char *dir, const unsigned char *f)
{
    printf("%s", dir);
    for (int i = 0; i < 20; i++)
        printf(" %02X", f[i]);
    printf("\n");
}

/* Waits the time that 20 bytes of 11 bits take at the port's current output speed. */
static void line_time(int m)
{
    static const struct { speed_t b; long bps; } v[] = {
        {B1200, 1200}, {B2400, 2400}, {B4800, 4800}, {B9600, 9600}, {B19200, 19200},
        {B38400, 38400}, {B57600, 57600}, {B115200, 115200}};
    struct termios t;
    long bps = 9600;
    if (tcgetattr(m, &t) == 0)
        for (size_t i = 0; i < sizeof v / sizeof v[0]; i++)
            if (cfgetospeed(&t) == v[i].b)
                bps = v[i].bps;
    usleep(20 * 11 * 1000000L / bps);
}

static unsigned char xor19(const unsigned char *f)
{
    unsigned char x = 0;
    for (int i = 0; i < 19; i++)
        x ^= f[i];
    return x;
}

int main(int argc, char **argv)
{
    int n = argc > 1 ? atoi(argv[1]) : 3;
    snprintf(link_name, sizeof link_name, "COM%d", n);
    setvbuf(stdout, NULL, _IOLBF, 0);

    int m = posix_openpt(O_RDWR | O_NOCTTY);
    if (m < 0 || grantpt(m) || unlockpt(m)) {
        perror("posix_openpt");
        return 1;
    }
    const char *pts = ptsname(m);
    /* The slave stays open here too, so the master keeps working while the program closes it. */
    int s = open(pts, O_RDWR | O_NOCTTY);
    struct termios t;
    tcgetattr(s, &t);
    cfmakeraw(&t);
    tcsetattr(s, TCSANOW, &t);
    unlink(link_name);
    if (symlink(pts, link_name)) {
        perror("symlink");
        return 1;
    }
    signal(SIGTERM, fin);
    signal(SIGINT, fin);
    printf("PLC SCD80 en %s (%s)\n", link_name, pts);

    unsigned char f[20];
    int len = 0;
    for (;;) {
        struct pollfd p = {m, POLLIN, 0};
        int r = poll(&p, 1, len ? 100 : -1);
        if (r == 0) {
            printf("trama incompleta de %d bytes descartada\n", len);
            len = 0;
            continue;
        }
        int k = read(m, f + len, 20 - len);
        if (k <= 0) {
            if (errno != EINTR && errno != EAGAIN)
                usleep(10000);
            continue;
        }
        len += k;
        if (len < 20)
            continue;
        len = 0;
        print_frame("<-", f);
        if (xor19(f) != f[19]) {
            printf("XOR erroneo, sin respuesta\n");
            continue;
        }
        unsigned char *b = mem[f[0]] + (f[2] + ((f[1] & 0x10) ? 256 : 0)) * 16;
        switch (f[1]) {
        case 0x0B:
        case 0x1B:
            memcpy(f + 3, b, 16);
            break;
        case 0x0A:
        case 0x1A:
            memcpy(b, f + 3, 16);
            f[3] = 0xAA;
            break;
        default:
            printf("comando desconocido, sin respuesta\n");
            continue;
        }
        f[19] = xor19(f);
        line_time(m);
        if (write(m, f, 20) == 20)
            print_frame("->", f);
    }
}
