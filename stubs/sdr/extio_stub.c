/* Stand-in for an ExtIO receiver plug-in library (ExtIO_*.dll), as CYRETECExtIOInterface.ExtIO
 * loads it. No hardware: 16-bit I/Q (sample type 3) at 192000 samples/s; from StartHW on, a thread
 * hands 1920 samples every 10 ms to the callback given by SetCallback, holding a carrier 5 kHz
 * above the tuned frequency plus a little noise, until StopHW. */
#include <math.h>
#include <pthread.h>
#include <stdbool.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define RATE 192000
#define BLOCK 1920
#define CARRIER_OFFSET_HZ 5000.0

typedef int (*extio_cb)(int cnt, int status, float iqoffs, void *data);
static extio_cb callback;
static int lo, running, gui;
static pthread_t thread;

bool InitHW(char *name, char *model, int *type) {
    strcpy(name, "ExtIO stand-in");
    strcpy(model, "Synthetic carrier");
    *type = 3;
    return true;
}

bool OpenHW(void) { return true; }
void SetCallback(extio_cb cb) { callback = cb; }
int SetHWLO(int freq) { lo = freq; return 0; }
int GetHWLO(void) { return lo; }
int GetHWSR(void) { return RATE; }
void ShowGUI(void) { gui = 1; }
void HideGUI(void) { gui = 0; }

static void *stream(void *arg) {
    short buf[2 * BLOCK];
    double phase = 0, step = 2 * M_PI * CARRIER_OFFSET_HZ / RATE;
    unsigned seed = 1;
    while (running) {
        for (int i = 0; i < BLOCK; i++, phase += step) {
            buf[2 * i] = (short)(16000 * cos(phase) + rand_r(&seed) % 33 - 16);
            buf[2 * i + 1] = (short)(16000 * sin(phase) + rand_r(&seed) % 33 - 16);
        }
        phase = fmod(phase, 2 * M_PI);
        if (callback) callback(BLOCK, 0, 0, buf);
        usleep(10000);
    }
    return 0;
}

int StartHW(int freq) {
    if (!callback || running) return -1;
    lo = freq;
    running = 1;
    return pthread_create(&thread, 0, stream, 0) == 0 ? BLOCK : -1;
}

void StopHW(void) {
    if (!running) return;
    running = 0;
    pthread_join(thread, 0);
}

void CloseHW(void) { StopHW(); }
