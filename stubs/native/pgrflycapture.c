/*
 * Stands in for pgrflycapture.dll, the FireWire camera's capture library, as imported by
 * 003_Video/src/Module.cs and Module.Capture.cs. One camera with a fixed serial number is on the bus;
 * its frames come from standin_image.c. Video modes 5/6 are a 640x480 window and 8/9 the full
 * 1024x768 sensor, the first of each pair 8-bit and the second 10 bits in 16-bit words; frame
 * rates 0..4 are 1.875, 3.75, 7.5, 15 and 30 frames per second. Camera registers hold what was
 * last written; register 0x1F20 reads the serial number.
 */
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include "standin_image.h"

#define SERIAL 1010001u
#define SENSOR_W 1024
#define SENSOR_H 768
#define MONO8 0x00000001
#define MONO16 0x00000020
#define MODE_CUSTOM 23
#define SERIAL_REGISTER 0x1F20u
#define NREGISTERS 128

enum { OK = 0, ERR_ARGUMENT, ERR_NOT_INITIALIZED, ERR_NOT_STARTED, ERR_TIMEOUT, ERR_IMAGE, ERR_NO_PROPERTY };
static const char *const messages[] = {
    "FLYCAPTURE_OK", "Invalid argument", "Camera not initialized", "Camera not started",
    "Grab timed out", "Image could not be read", "Property not present"
};

typedef struct {
    unsigned int ulSeconds, ulMicroSeconds, ulCycleSeconds, ulCycleCount, ulCycleOffset;
} FlyCaptureTimestamp;

typedef struct {
    int iRows, iCols, iRowInc, videoMode;
    FlyCaptureTimestamp timeStamp;
    unsigned char *pData;
    _Bool bStippled;
    int pixelFormat, iNumImages;
    unsigned int ulReserved[5];
} FlyCaptureImage;

enum { PROP_BRIGHTNESS = 0, PROP_AUTO_EXPOSURE = 1, PROP_SHUTTER = 12, PROP_GAIN = 13, NPROPS = 16 };
static const int propMin[NPROPS] = { [PROP_BRIGHTNESS] = 0, [PROP_AUTO_EXPOSURE] = 0, [PROP_SHUTTER] = 1, [PROP_GAIN] = 0 };
static const int propMax[NPROPS] = { [PROP_BRIGHTNESS] = 255, [PROP_AUTO_EXPOSURE] = 1023, [PROP_SHUTTER] = 4095, [PROP_GAIN] = 1023 };
static const int propDefault[NPROPS] = { [PROP_BRIGHTNESS] = 0, [PROP_AUTO_EXPOSURE] = 512, [PROP_SHUTTER] = 16, [PROP_GAIN] = 220 };

typedef struct {
    unsigned int serial;
    int streaming, videoMode, frameRate, pixelFormat;
    unsigned int left, top, width, height;
    double rate;
    unsigned int timeoutMs, frameNumber;
    int value[NPROPS], value2[NPROPS];
    _Bool isAuto[NPROPS];
    unsigned int registers[NREGISTERS];
    _Bool triggerOn;
    int triggerPolarity, triggerSource, triggerMode, triggerParameter;
    struct timespec next;
    unsigned char *buffer;
} Context;

/* The properties the camera has; only these index the tables. */
static int present(int p) { return p == PROP_BRIGHTNESS || p == PROP_AUTO_EXPOSURE || p == PROP_SHUTTER || p == PROP_GAIN; }

const char *flycaptureErrorToString(int error)
{
    return error >= 0 && error <= ERR_NO_PROPERTY ? messages[error] : "Unknown error";
}

int flycaptureGetLibraryVersion(void) { return 108; }

int flycaptureBusCameraCount(unsigned int *count) { *count = 1; return OK; }

int flycaptureCreateContext(void **ctx)
{
    Context *c = calloc(1, sizeof(Context));
    int p;
    if (c == NULL)
        return ERR_ARGUMENT;
    for (p = 0; p < NPROPS; p++)
        c->value[p] = propDefault[p];
    c->timeoutMs = 1000;
    c->videoMode = 5;
    c->frameRate = 4;
    *ctx = c;
    return OK;
}

int flycaptureDestroyContext(void *ctx)
{
    Context *c = ctx;
    free(c->buffer);
    free(c);
    return OK;
}

int flycaptureInitialize(void *ctx, unsigned int busIndex)
{
    if (busIndex != 0)
        return ERR_NOT_INITIALIZED;
    ((Context *)ctx)->serial = SERIAL;
    return OK;
}

int flycaptureInitializeFromSerialNumber(void *ctx, unsigned int serial)
{
    if (serial != SERIAL)
        return ERR_NOT_INITIALIZED;
    ((Context *)ctx)->serial = serial;
    return OK;
}

static int mode_size(int mode, unsigned int *w, unsigned int *h, int *format, int *maxRate)
{
    if (mode == 5 || mode == 6) { *w = 640; *h = 480; *maxRate = 4; }
    else if (mode == 8 || mode == 9) { *w = SENSOR_W; *h = SENSOR_H; *maxRate = 3; }
    else return -1;
    *format = (mode == 5 || mode == 8) ? MONO8 : MONO16;
    return 0;
}

int flycaptureCheckVideoMode(void *ctx, int videoMode, int frameRate, _Bool *supported)
{
    unsigned int w, h;
    int format, maxRate;
    (void)ctx;
    *supported = mode_size(videoMode, &w, &h, &format, &maxRate) == 0 && frameRate >= 0 && frameRate <= maxRate;
    return OK;
}

static int begin(Context *c)
{
    c->streaming = 1;
    clock_gettime(CLOCK_MONOTONIC, &c->next);
    return OK;
}

int flycaptureStart(void *ctx, int videoMode, int frameRate)
{
    Context *c = ctx;
    int maxRate;
    if (c->serial == 0)
        return ERR_NOT_INITIALIZED;
    if (mode_size(videoMode, &c->width, &c->height, &c->pixelFormat, &maxRate) != 0 || frameRate < 0 || frameRate > maxRate)
        return ERR_ARGUMENT;
    c->left = (SENSOR_W - c->width) / 2;
    c->top = (SENSOR_H - c->height) / 2;
    c->videoMode = videoMode;
    c->frameRate = frameRate;
    c->rate = 1.875 * (1 << frameRate);
    return begin(c);
}

/* bandwidth is the share (percent) of the 30 frames per second the full sensor would need */
int flycaptureStartCustomImage(void *ctx, unsigned int mode, unsigned int left, unsigned int top,
                               unsigned int width, unsigned int height, float bandwidth, int format)
{
    Context *c = ctx;
    (void)mode;
    if (c->serial == 0)
        return ERR_NOT_INITIALIZED;
    if (width == 0 || height == 0 || left + width > SENSOR_W || top + height > SENSOR_H ||
        (format != MONO8 && format != MONO16) || bandwidth <= 0.0f || bandwidth > 100.0f)
        return ERR_ARGUMENT;
    c->left = left;
    c->top = top;
    c->width = width;
    c->height = height;
    c->pixelFormat = format;
    c->videoMode = MODE_CUSTOM;
    c->rate = 30.0 * bandwidth / 100.0 * ((double)SENSOR_W * SENSOR_H) / ((double)width * height);
    if (c->rate > 60.0)
        c->rate = 60.0;
    return begin(c);
}

int flycaptureStop(void *ctx)
{
    ((Context *)ctx)->streaming = 0;
    return OK;
}

int flycaptureGetCurrentVideoMode(void *ctx, int *videoMode, int *frameRate)
{
    Context *c = ctx;
    *videoMode = c->videoMode;
    *frameRate = c->frameRate;
    return OK;
}

int flycaptureSetGrabTimeoutEx(void *ctx, unsigned int timeout)
{
    ((Context *)ctx)->timeoutMs = timeout;
    return OK;
}

/* Waits for the next frame period (forever when triggered, as no trigger source is attached). */
int flycaptureGrabImage2(void *ctx, FlyCaptureImage *image)
{
    Context *c = ctx;
    int bpp;
    struct timespec now;
    unsigned char *buffer;
    if (!c->streaming)
        return ERR_NOT_STARTED;
    if (c->triggerOn)
    {
        standin_sleep_ms(c->timeoutMs);
        return ERR_TIMEOUT;
    }
    if (standin_wait_frame(&c->next, 1000.0 / c->rate, c->timeoutMs) != 0)
        return ERR_TIMEOUT;

    bpp = c->pixelFormat == MONO8 ? 1 : 2;
    buffer = realloc(c->buffer, (size_t)c->width * c->height * bpp);
    if (buffer == NULL)
        return ERR_ARGUMENT;
    c->buffer = buffer;
    if (standin_fill(buffer, c->width, c->height, c->width * bpp, bpp, bpp == 1 ? 255 : 1023, c->left, c->top,
                     (double)c->value[PROP_SHUTTER] / propDefault[PROP_SHUTTER] *
                     (c->value[PROP_GAIN] + 100.0) / (propDefault[PROP_GAIN] + 100.0)) != 0)
        return ERR_IMAGE;
    clock_gettime(CLOCK_REALTIME, &now);
    memset(image, 0, sizeof(*image));
    image->iRows = c->height;
    image->iCols = c->width;
    image->iRowInc = c->width * bpp;
    image->videoMode = c->videoMode;
    image->timeStamp.ulSeconds = (unsigned int)now.tv_sec;
    image->timeStamp.ulMicroSeconds = (unsigned int)(now.tv_nsec / 1000);
    image->pData = buffer; /* owned by the context, valid until the next grab */
    image->pixelFormat = c->pixelFormat;
    image->iNumImages = 1;
    image->ulReserved[0] = ++c->frameNumber;
    return OK;
}

int flycaptureSetCameraProperty(void *ctx, int property, int value, int value2, _Bool isAuto)
{
    Context *c = ctx;
    if (!present(property))
        return ERR_NO_PROPERTY;
    if (value < propMin[property] || value > propMax[property])
        return ERR_ARGUMENT;
    c->value[property] = value;
    c->value2[property] = value2;
    c->isAuto[property] = isAuto;
    return OK;
}

int flycaptureGetCameraProperty(void *ctx, int property, int *value, int *value2, _Bool *isAuto)
{
    Context *c = ctx;
    if (!present(property))
        return ERR_NO_PROPERTY;
    *value = c->value[property];
    *value2 = c->value2[property];
    *isAuto = c->isAuto[property];
    return OK;
}

int flycaptureGetCameraPropertyRange(void *ctx, int property, _Bool *isPresent, int *minimum, int *maximum,
                                     int *defaultValue, _Bool *autoSupported, _Bool *manualSupported)
{
    (void)ctx;
    *isPresent = present(property);
    if (!*isPresent)
        return OK;
    *minimum = propMin[property];
    *maximum = propMax[property];
    *defaultValue = propDefault[property];
    *autoSupported = 1;
    *manualSupported = 1;
    return OK;
}

/* Registers from 0x1000 on, four bytes apart; the GPIO lines sit at 0x1110 + 0x10 * pin. */
static unsigned int *reg(Context *c, unsigned int address)
{
    unsigned int i = (address - 0x1000u) / 4;
    return address >= 0x1000u && address % 4 == 0 && i < NREGISTERS ? &c->registers[i] : NULL;
}

int flycaptureSetCameraRegister(void *ctx, unsigned int address, unsigned int value)
{
    unsigned int *r = reg(ctx, address);
    if (r == NULL)
        return ERR_ARGUMENT;
    *r = value;
    return OK;
}

int flycaptureGetCameraRegister(void *ctx, unsigned int address, unsigned int *value)
{
    unsigned int *r = reg(ctx, address);
    if (address == SERIAL_REGISTER)
    {
        if (((Context *)ctx)->serial == 0)
            return ERR_NOT_INITIALIZED;
        *value = ((Context *)ctx)->serial;
        return OK;
    }
    if (r == NULL)
        return ERR_ARGUMENT;
    *value = *r;
    return OK;
}

int flycaptureSetTrigger(void *ctx, _Bool enabled, int polarity, int source, int mode, int parameter)
{
    Context *c = ctx;
    c->triggerOn = enabled;
    c->triggerPolarity = polarity;
    c->triggerSource = source;
    c->triggerMode = mode;
    c->triggerParameter = parameter;
    return OK;
}

int flycaptureGetTrigger(void *ctx, _Bool *enabled, int *polarity, int *source, int *rawValue, int *mode, int *parameter)
{
    Context *c = ctx;
    *enabled = c->triggerOn;
    *polarity = c->triggerPolarity;
    *source = c->triggerSource;
    *mode = c->triggerMode;
    *parameter = c->triggerParameter;
    *rawValue = (c->triggerOn ? 1 << 25 : 0) | (c->triggerPolarity & 1) << 24 | (c->triggerMode & 0xF) << 16 | (c->triggerParameter & 0xFFF);
    return OK;
}
