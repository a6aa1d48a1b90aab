/* Stand-in for the SDRplay API library (libsdrplay_api / sdrplay_api.dll), as the SDR server (PridaVo)
 * calls it. No hardware and no service: two devices, an RSP1A (hwVer 255) and an RSPduo (hwVer 3).
 * sdrplay_api_Init starts a thread per device that delivers 16-bit I and Q through the program's
 * stream callback every 10 ms, at the output rate the program's parameters give (ADC rate fsHz,
 * divided by 3 in the 1620 kHz low-IF mode and by the decimation factor when enabled), holding a
 * carrier 5 kHz above the tuned frequency (rfHz) plus a little noise, until sdrplay_api_Uninit.
 * Parameter blocks are laid out as the program marshals its structures. */
#include <math.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define CARRIER_OFFSET_HZ 5000.0
#define NDEV 2
/* byte offsets in the parameter blocks */
#define DEV_FSHZ 8
#define RX_IFTYPE 4
#define RX_RFHZ 40
#define RX_DEC_ENABLE 74
#define RX_DEC_FACTOR 75

typedef struct {
    char SerNo[64]; unsigned char hwVer; int tuner; int rspDuoMode; unsigned char valid;
    double rspDuoSampleFreq; void *dev;
} sdrplay_api_DeviceT;
typedef struct { unsigned char *devParams, *rxChannelA, *rxChannelB; } sdrplay_api_DeviceParamsT;
typedef struct { uint32_t firstSampleNum; int grChanged, rfChanged, fsChanged; uint32_t numSamples; } stream_params_t;
typedef void (*stream_cb)(short *, short *, stream_params_t *, unsigned, unsigned, void *);
typedef void (*event_cb)(int, int, void *, void *);
typedef struct { stream_cb streamA, streamB; event_cb event; } sdrplay_api_CallbackFnsT;

typedef struct {
    const char *serial; unsigned char hwVer; int selected, tuner, running;
    unsigned char devParams[64], rxA[144], rxB[144];
    sdrplay_api_DeviceParamsT params;
    sdrplay_api_CallbackFnsT cb; void *ctx; pthread_t thread;
} stub_dev;

static stub_dev devs[NDEV] = { { "1811034521", 255 }, { "1910076543", 3 } };

int sdrplay_api_Open(void) { return 0; }
int sdrplay_api_Close(void) { return 0; }
int sdrplay_api_LockDeviceApi(void) { return 0; }
int sdrplay_api_UnlockDeviceApi(void) { return 0; }

int sdrplay_api_GetDevices(sdrplay_api_DeviceT *list, unsigned *num, unsigned max) {
    unsigned n = 0;
    for (int i = 0; i < NDEV && n < max; i++) {
        if (devs[i].selected) continue;
        memset(&list[n], 0, sizeof list[n]);
        strcpy(list[n].SerNo, devs[i].serial);
        list[n].hwVer = devs[i].hwVer;
        list[n].valid = 1;
        list[n].dev = &devs[i];
        n++;
    }
    *num = n;
    return 0;
}

static stub_dev *find(sdrplay_api_DeviceT *d) {
    for (int i = 0; i < NDEV; i++)
        if (strcmp(d->SerNo, devs[i].serial) == 0) return &devs[i];
    return 0;
}

int sdrplay_api_SelectDevice(sdrplay_api_DeviceT *d) {
    stub_dev *s = find(d);
    if (!s || s->selected) return 1;
    s->selected = 1;
    s->params.devParams = s->devParams;
    s->params.rxChannelA = s->rxA;
    s->params.rxChannelB = s->hwVer == 3 ? s->rxB : 0;
    if (s->hwVer == 3) {
        if (d->tuner == 0) d->tuner = 1;
        if (d->rspDuoMode == 0) d->rspDuoMode = 1;
    }
    s->tuner = d->tuner;
    d->dev = s;
    return 0;
}

int sdrplay_api_ReleaseDevice(sdrplay_api_DeviceT *d) {
    stub_dev *s = find(d);
    if (!s) return 2;
    s->selected = 0;
    return 0;
}

int sdrplay_api_GetDeviceParams(void *dev, sdrplay_api_DeviceParamsT **p) {
    stub_dev *s = dev;
    if (!s || !s->selected) return 10;
    *p = &s->params;
    return 0;
}

static void *stream(void *arg) {
    stub_dev *s = arg;
    unsigned char *rx = s->tuner == 2 ? s->rxB : s->rxA;
    double fs, rf;
    int iftype;
    memcpy(&fs, s->devParams + DEV_FSHZ, sizeof fs);
    memcpy(&rf, rx + RX_RFHZ, sizeof rf);
    memcpy(&iftype, rx + RX_IFTYPE, sizeof iftype);
    double rate = iftype == 1620 ? fs / 3 : fs;
    if (rx[RX_DEC_ENABLE] && rx[RX_DEC_FACTOR] > 1) rate /= rx[RX_DEC_FACTOR];
    unsigned n = (unsigned)(rate / 100);
    short *xi = malloc(sizeof(short) * n), *xq = malloc(sizeof(short) * n);
    double phase = 0, step = 2 * M_PI * CARRIER_OFFSET_HZ / rate;
    unsigned seed = 1, first = 0;
    stream_cb cb = s->tuner == 2 ? s->cb.streamB : s->cb.streamA;
    while (s->running) {
        for (unsigned i = 0; i < n; i++, phase += step) {
            xi[i] = (short)(16000 * cos(phase) + rand_r(&seed) % 33 - 16);
            xq[i] = (short)(16000 * sin(phase) + rand_r(&seed) % 33 - 16);
        }
        phase = fmod(phase, 2 * M_PI);
        stream_params_t p = { first, 0, 0, 0, n };
        cb(xi, xq, &p, n, first == 0, s->ctx);
        first += n;
        usleep(10000);
    }
    free(xi);
    free(xq);
    return 0;
}

int sdrplay_api_Init(void *dev, sdrplay_api_CallbackFnsT *fns, void *ctx) {
    stub_dev *s = dev;
    if (!s || !s->selected) return 10;
    if (s->running) return 9;
    s->cb = *fns;
    s->ctx = ctx;
    s->running = 1;
    return pthread_create(&s->thread, 0, stream, s) == 0 ? 0 : 1;
}

int sdrplay_api_Uninit(void *dev) {
    stub_dev *s = dev;
    if (!s || !s->running) return 16;
    s->running = 0;
    pthread_join(s->thread, 0);
    return 0;
}
