/* Stand-in for a transceiver on a serial port (a device that cannot be had here).
 * Opens a pseudo-terminal, links it under the given name (e.g. COM5 in the logger's working
 * folder) and answers the Kenwood text CAT commands, each ending in ';': FA/FB (VFO A/B in Hz,
 * 11 digits), MD (mode 1 LSB, 2 USB, 3 CW, 4 FM, 5 AM, 6 FSK, 7 CW-R, 9 FSK-R), FR/FT (receive
 * and transmit VFO), AI, TX/RX, RT/XT/RC, FL (the IF filters, 6 digits: 8.83 MHz and 455 kHz
 * filter) and IF (the 38-character status). A command with digits sets, without reads; an
 * unknown one gets "?;". Lines on stdin are taken as commands from the front panel (no answer).
 * Each change is printed on stdout as "freq N mode M" (a filter change as "filter NNNNNN"); with
 * -v each command received too ("cmd FA").
 * Build: cc -O2 -o stubs/rig/rigsim stubs/rig/rigsim.c
 * Run:   stubs/rig/rigsim -l COM5 [-f 14025000] [-m 3] [-v]   (with stubs/rotor/libptyshim.so preloaded
 *        into the program that opens the port) */
#define _DEFAULT_SOURCE
#define _XOPEN_SOURCE 600
#include <fcntl.h>
#include <poll.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

static const char *link_name;
static long long vfo[2] = { 14025000, 14025000 };
static int mode = 3, rx, tx, ai, transmit, rit, xit, reported_mode = -1;
static long long reported_freq = -1;
static char filter[7] = "007007", reported_filter[7] = "007007";

static void quit(int sig) { (void)sig; if (link_name) unlink(link_name); _exit(0); }

/* Carries out one command (without its ';'); writes the answer, if any, into out. */
static void command(const char *cmd, char *out, size_t size)
{
    const char *arg = cmd + 2;
    int has = *arg != 0;

    out[0] = 0;
    if (!strncmp(cmd, "FA", 2) || !strncmp(cmd, "FB", 2)) {
        int v = cmd[1] == 'B';
        if (has) vfo[v] = atoll(arg);
        else snprintf(out, size, "F%c%011lld;", v ? 'B' : 'A', vfo[v]);
    } else if (!strncmp(cmd, "MD", 2)) {
        if (has) mode = atoi(arg);
        else snprintf(out, size, "MD%d;", mode);
    } else if (!strncmp(cmd, "FR", 2) || !strncmp(cmd, "FT", 2)) {
        int *which = cmd[1] == 'R' ? &rx : &tx;
        if (has) { *which = atoi(arg) == 1; if (which == &rx) tx = rx; }
        else snprintf(out, size, "%.2s%d;", cmd, *which);
    } else if (!strncmp(cmd, "AI", 2)) {
        if (has) ai = atoi(arg);
        else snprintf(out, size, "AI%d;", ai);
    } else if (!strncmp(cmd, "TX", 2) || !strcmp(cmd, "RX")) {
        transmit = cmd[0] == 'T';
    } else if (!strncmp(cmd, "RT", 2) || !strncmp(cmd, "XT", 2)) {
        int *which = cmd[0] == 'R' ? &rit : &xit;
        if (has) *which = atoi(arg) == 1;
        else snprintf(out, size, "%.2s%d;", cmd, *which);
    } else if (!strncmp(cmd, "FL", 2)) {
        if (has) snprintf(filter, sizeof filter, "%.6s", arg);
        else snprintf(out, size, "FL%s;", filter);
    } else if (!strcmp(cmd, "RC")) {
        /* RIT/XIT offset is always 0 here */
    } else if (!strcmp(cmd, "IF")) {
        /* frequency, 5 step digits, RIT/XIT offset, RIT, XIT, memory bank and channel, TX/RX,
           mode, receive VFO, scan, split, tone, tone number, shift */
        snprintf(out, size, "IF%011lld     +0000%d%d000%d%d%d0%d0000;", vfo[transmit ? tx : rx], rit, xit,
                 transmit, mode, rx, rx != tx);
    } else if (cmd[0]) {
        snprintf(out, size, "?;");
    }
}

int main(int argc, char **argv)
{
    int opt, master, slave, panel = 0, verbose = 0;
    char cmd[64], out[64], line[64];
    size_t n = 0;
    struct termios t;

    while ((opt = getopt(argc, argv, "l:f:m:v")) != -1) {
        if (opt == 'l') link_name = optarg;
        else if (opt == 'f') vfo[0] = vfo[1] = atoll(optarg);
        else if (opt == 'm') mode = atoi(optarg);
        else if (opt == 'v') verbose = 1;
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
    /* Unbuffered, so that a second panel line already written stays in the pipe for poll. */
    setvbuf(stdin, NULL, _IONBF, 0);
    signal(SIGINT, quit);
    signal(SIGTERM, quit);
    signal(SIGHUP, quit);
    printf("Kenwood CAT %s on %s\n", link_name ? link_name : "", ptsname(master));
    fflush(stdout);
    for (;;) {
        struct pollfd p[2] = { { master, POLLIN, 0 }, { panel, POLLIN, 0 } };
        char c;
        if (vfo[rx] != reported_freq || mode != reported_mode) {
            reported_freq = vfo[rx];
            reported_mode = mode;
            printf("freq %lld mode %d\n", reported_freq, reported_mode);
            fflush(stdout);
        }
        if (strcmp(filter, reported_filter)) {
            strcpy(reported_filter, filter);
            printf("filter %s\n", reported_filter);
            fflush(stdout);
        }
        if (poll(p, 2, 1000) <= 0) continue;
        if (p[1].revents & POLLIN) {
            if (!fgets(line, sizeof line, stdin)) panel = -1;
            else { line[strcspn(line, ";\r\n")] = 0; command(line, out, sizeof out); }
            continue;
        }
        if (read(master, &c, 1) != 1) continue;
        if (c != ';') { if (c != '\r' && c != '\n' && n < sizeof cmd - 1) cmd[n++] = c; continue; }
        cmd[n] = 0;
        n = 0;
        if (verbose) { printf("cmd %s\n", cmd); fflush(stdout); }
        command(cmd, out, sizeof out);
        if (out[0] && write(master, out, strlen(out)) < 0) perror("write");
    }
}
