/* Stand-in for a LEP device, not a rebuilt one: runs COMMAND with LEPCOM_PORT naming a
   pseudo-terminal, and answers each "ver" ended by a carriage return with VERSION. */
#define _XOPEN_SOURCE 700
#include <fcntl.h>
#include <poll.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

int main(int argc, char **argv)
{
    char line[256], c;
    size_t n = 0;
    int m, status;
    pid_t pid;

    if (argc < 3) {
        fprintf(stderr, "usage: lepdev VERSION COMMAND...\n");
        return 2;
    }
    m = open("/dev/ptmx", O_RDWR | O_NOCTTY | O_CLOEXEC);
    if (m < 0 || grantpt(m) || unlockpt(m)) {
        perror("lepdev");
        return 1;
    }
    /* Held open here, so that the device side never hangs up while COMMAND runs. */
    open(ptsname(m), O_RDWR | O_NOCTTY | O_CLOEXEC);
    setenv("LEPCOM_PORT", ptsname(m), 1);
    if ((pid = fork()) < 0) {
        perror("lepdev");
        return 1;
    }
    if (pid == 0) {
        execvp(argv[2], argv + 2);
        perror(argv[2]);
        _exit(127);
    }
    while (waitpid(pid, &status, WNOHANG) == 0) {
        struct pollfd p = { m, POLLIN, 0 };

        if (poll(&p, 1, 100) <= 0 || read(m, &c, 1) != 1)
            continue;
        if (c != '\r') {
            if (n < sizeof line - 1)
                line[n++] = c;
            continue;
        }
        line[n] = 0;
        n = 0;
        if (!strcmp(line, "ver"))
            dprintf(m, "%s\r\n", argv[1]);
    }
    return WIFEXITED(status) ? WEXITSTATUS(status) : 128 + WTERMSIG(status);
}
