/* Stand-in for a serial rotor controller (a device that cannot be had here).
 * Opens a pseudo-terminal, links it under the given name (e.g. COM3 in the rotor program's
 * working folder) and answers like a Yaesu GS-232 (-t yaesu: Mxxx, S, C -> +0xxx) or an
 * Idiom Press Rotor-EZ / Hy-Gain DCU-1 (-t ez: AP1xxx<CR>, AP1xxx; AM1;, AI1; -> ;xxx, ";" stops).
 * The heading moves toward the target at -s degrees a second; each change is printed on stdout.
 * Build: cc -O2 -o stubs/rotor/rotorsim stubs/rotor/rotorsim.c
 * Run:   stubs/rotor/rotorsim -t yaesu -l COM3 [-s 10] [-a 0] */
#define _DEFAULT_SOURCE
#define _XOPEN_SOURCE 600
#include <fcntl.h>
#include <poll.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

static const char *link_name;
static void quit(int sig) { (void)sig; if (link_name) unlink(link_name); _exit(0); }

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

int main(int argc, char **argv)
{
    int ez = 0, opt, master, slave, moving = 0, reported = -1;
    double speed = 10, heading = 0, target = 0, last;
    char cmd[64], out[32];
    size_t n = 0;
    struct termios t;

    while ((opt = getopt(argc, argv, "t:l:s:a:")) != -1) {
        if (opt == 't') ez = strcmp(optarg, "ez") == 0;
        else if (opt == 'l') link_name = optarg;
        else if (opt == 's') speed = atof(optarg);
        else if (opt == 'a') heading = target = atof(optarg);
    }
    master = posix_openpt(O_RDWR | O_NOCTTY);
    if (master < 0 || grantpt(master) || unlockpt(master)) { perror("pty"); return 1; }
    /* Hold the slave open so the master keeps working while the program closes its port. */
    slave = open(ptsname(master), O_RDWR | O_NOCTTY);
    tcgetattr(slave, &t);
    cfmakeraw(&t);
    tcsetattr(slave, TCSANOW, &t);
    if (link_name) {
        unlink(link_name);
        if (symlink(ptsname(master), link_name)) { perror("symlink"); return 1; }
    }
    signal(SIGINT, quit);
    signal(SIGTERM, quit);
    printf("%s %s on %s\n", ez ? "Rotor-EZ" : "GS-232", link_name ? link_name : "", ptsname(master));
    fflush(stdout);
    last = now();
    for (;;) {
        struct pollfd p = { master, POLLIN, 0 };
        char c;
        double t1 = now(), step = speed * (t1 - last);
        last = t1;
        if (moving) {
            if (target > heading) heading = heading + step > target ? target : heading + step;
            else heading = heading - step < target ? target : heading - step;
            if (heading == target) moving = 0;
        }
        if ((int)heading != reported) {
            reported = (int)heading;
            printf("heading %d\n", reported);
            fflush(stdout);
        }
        if (poll(&p, 1, 100) <= 0 || read(master, &c, 1) != 1) continue;
        if (ez && c == ';' && n == 0) { moving = 0; continue; }          /* ";" alone stops */
        if (c != '\r' && c != '\n' && c != ';') { if (n < sizeof cmd - 1) cmd[n++] = c; continue; }
        cmd[n] = 0;
        n = 0;
        out[0] = 0;
        if (ez) {
            if (strncmp(cmd, "AP1", 3) == 0 && strlen(cmd) >= 6) {
                target = atoi(cmd + 3);
                if (c == '\r') moving = 1;                                /* AP1xxx<CR> executes */
            } else if (strcmp(cmd, "AM1") == 0) moving = 1;
            else if (strcmp(cmd, "AI1") == 0) snprintf(out, sizeof out, ";%03d", (int)(heading + 0.5) % 360);
        } else {
            if ((cmd[0] == 'M' || cmd[0] == 'm') && strlen(cmd) >= 4) { target = atoi(cmd + 1); moving = 1; }
            else if (cmd[0] == 'S' || cmd[0] == 's' || cmd[0] == 'A' || cmd[0] == 'a') moving = 0;
            else if (cmd[0] == 'C' || cmd[0] == 'c') snprintf(out, sizeof out, "+0%03d\r\n", (int)(heading + 0.5));
            else if (cmd[0]) strcpy(out, "?>\r\n");
        }
        if (out[0] && write(master, out, strlen(out)) < 0) perror("write");
    }
}
