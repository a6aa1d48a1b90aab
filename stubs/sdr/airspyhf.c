/* Stand-in for the Airspy HF+ library (libairspyhf / airspyhf.dll), as the SDR server (PridaVo) calls it.
 * No hardware: one device with a fixed serial number; once started, a thread delivers interleaved
 * float I/Q at the sample rate the program set, holding a carrier 5 kHz above the tuned frequency
 * plus a little noise, through the program's own callback, every 10 ms until airspyhf_stop. */
#include <math.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <unistd.h>

#define STUB_SERIAL 0x3B52AB5DAB4E1C5DULL
#define CARRIER_OFFSET_HZ 5000.0

typedef struct {
    void *device; void *ctx; float *samples; int sample_count; uint64_t dropped_samples;
} airspyhf_transfer_t;
typedef int (*airspyhf_cb)(airspyhf_transfer_t *);
typedef struct { uint32_t part_id; uint32_t serial_no[4]; } airspyhf_read_partid_serialno_t;

typedef struct {
    uint64_t serial; uint32_t freq, rate; int open, running;
    airspyhf_cb cb; void *ctx; pthread_t thread;
} dev_t_;

static dev_t_ the_dev = { STUB_SERIAL, 0, 768000, 0, 0, 0, 0 };

int airspyhf_list_devices(uint64_t *serials, int count) {
    if (serials && count > 0) serials[0] = the_dev.serial;
    return 1;
}

int airspyhf_open_sn(void **device, uint64_t sn) {
    if (sn != the_dev.serial || the_dev.open) return -1;
    the_dev.open = 1;
    *device = &the_dev;
    return 0;
}

int airspyhf_open(void **device) { return airspyhf_open_sn(device, the_dev.serial); }

int airspyhf_board_partid_serialno_read(void *device, airspyhf_read_partid_serialno_t *p) {
    dev_t_ *d = device;
    p->part_id = 0x6A;
    p->serial_no[0] = (uint32_t)(d->serial >> 32);
    p->serial_no[1] = (uint32_t)d->serial;
    p->serial_no[2] = p->serial_no[3] = 0;
    return 0;
}

int airspyhf_set_samplerate(void *device, uint32_t rate) { ((dev_t_ *)device)->rate = rate; return 0; }
int airspyhf_set_freq(void *device, uint32_t hz) { ((dev_t_ *)device)->freq = hz; return 0; }
int airspyhf_set_calibration(void *device, int32_t ppb) { return 0; }
int airspyhf_set_hf_lna(void *device, uint8_t flag) { return 0; }
int airspyhf_set_hf_agc(void *device, uint8_t flag) { return 0; }
int airspyhf_set_hf_att(void *device, uint8_t value) { return value <= 8 ? 0 : -1; }

static void *stream(void *arg) {
    dev_t_ *d = arg;
    int n = d->rate / 100;
    float *buf = malloc(sizeof(float) * 2 * n);
    double phase = 0, step = 2 * M_PI * CARRIER_OFFSET_HZ / d->rate;
    unsigned seed = 1;
    while (d->running) {
        for (int i = 0; i < n; i++, phase += step) {
            buf[2 * i] = 0.5f * cos(phase) + 1e-3f * (rand_r(&seed) / (float)RAND_MAX - 0.5f);
            buf[2 * i + 1] = 0.5f * sin(phase) + 1e-3f * (rand_r(&seed) / (float)RAND_MAX - 0.5f);
        }
        phase = fmod(phase, 2 * M_PI);
        airspyhf_transfer_t t = { d, d->ctx, buf, n, 0 };
        d->cb(&t);
        usleep(10000);
    }
    free(buf);
    return 0;
}

int airspyhf_start(void *device, airspyhf_cb cb, void *ctx) {
    dev_t_ *d = device;
    if (d->running) return -1;
    d->cb = cb; d->ctx = ctx; d->running = 1;
    return pthread_create(&d->thread, 0, stream, d) == 0 ? 0 : -1;
}

int airspyhf_stop(void *device) {
    dev_t_ *d = device;
    if (!d->running) return 0;
    d->running = 0;
    pthread_join(d->thread, 0);
    return 0;
}

int airspyhf_close(void *device) {
    airspyhf_stop(device);
    ((dev_t_ *)device)->open = 0;
    return 0;
}
