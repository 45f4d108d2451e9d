/* Stand-in for the native LepCom.Dll: the calls the demos make, done for real on the serial
   port that the LEPCOM_PORT environment variable names. */
#include <fcntl.h>
#include <poll.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

static int fd = -1;
static char rx[1024];
static unsigned rxlen;

/* Stands in for the setup dialog: shows the port that is set. */
int LepComShowSetup(void)
{
    const char *port = getenv("LEPCOM_PORT");

    dprintf(1, "LepCom port: %s\n", port ? port : "(not set)");
    return 0;
}

/* Returns the count of ports opened. */
int LepComOpen(void)
{
    const char *port = getenv("LEPCOM_PORT");
    struct termios t;

    if (!port || (fd = open(port, O_RDWR | O_NOCTTY)) < 0)
        return 0;
    tcgetattr(fd, &t);
    cfmakeraw(&t);
    tcsetattr(fd, TCSANOW, &t);
    rxlen = 0;
    return 1;
}

int LepComClose(void)
{
    int result = close(fd);

    fd = -1;
    return result;
}

int LepComWrite(char *str, unsigned len)
{
    return (int)write(fd, str, len);
}

/* Receives until a line feed is held or timeout milliseconds have passed. */
int LepComWait4LF(unsigned timeout)
{
    struct pollfd p = { fd, POLLIN, 0 };
    struct timespec start, now;
    long left = timeout;
    ssize_t n;

    clock_gettime(CLOCK_MONOTONIC, &start);
    while (!memchr(rx, '\n', rxlen) && rxlen < sizeof rx && left >= 0 && poll(&p, 1, left) > 0) {
        if ((n = read(fd, rx + rxlen, sizeof rx - rxlen)) <= 0)
            break;
        rxlen += n;
        clock_gettime(CLOCK_MONOTONIC, &now);
        left = timeout - (now.tv_sec - start.tv_sec) * 1000 - (now.tv_nsec - start.tv_nsec) / 1000000;
    }
    return rxlen;
}

/* Hands over up to size received bytes, ended by a NUL. */
int LepComRead(char *buffer, unsigned size)
{
    unsigned n = size < rxlen ? size : rxlen;

    memcpy(buffer, rx, n);
    buffer[n] = 0;
    memmove(rx, rx + n, rxlen - n);
    rxlen -= n;
    return n;
}
