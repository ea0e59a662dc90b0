/*
 * Stands in for BeamStarUSBAPI.dll, the USB beam camera's capture library, as imported by
 * 001_CALVATRAVideo/src/BeamStarUSBManagedWrapper.cs. One camera with a fixed serial number is
 * on the bus; its frames come from standin_image.c. Gain is kept in tenths of a dB and shutter in
 * tenths of a millisecond, so each conversion pair is an exact inverse on integer settings.
 * bsusbcaptureSetCameraTrigger puts it into triggered capture, where no frame comes (no trigger
 * source is attached), and bsusbcaptureStartCustomImage back into free-running capture.
 */
#include <stdlib.h>
#include <math.h>
#include <time.h>
#include "standin_image.h"

#define SERIAL 62001u
#define MODEL 5
#define SENSOR_W 1280
#define SENSOR_H 960 /* 4:3, as the 3D display's grid sizes (80 x 60 ...) must divide the frame */
#define PIXEL_UM 6.7

enum { OK = 0, ERR_ARGUMENT, ERR_NO_CAMERA, ERR_NOT_STARTED, ERR_TIMEOUT, ERR_IMAGE };
static const char *const messages[] = {
    "OK", "Invalid argument", "No camera initialized", "Capture not started", "Grab timed out",
    "Image could not be read"
};

/* Pack(4) puts the pixel pointer at byte offset 20, where the managed Close reads it. */
#pragma pack(push, 4)
typedef struct {
    unsigned int width, height, rowBytes, pixelFormat, frameNumber;
    unsigned char *data;
} BSUSBCaptureImage;
#pragma pack(pop)

typedef struct {
    unsigned int serialNumber;
    int model;
    unsigned int sensorWidth, sensorHeight, maxPixelBits;
} BSUSBCaptureInfo;

typedef struct {
    int initialized, streaming, triggered;
    unsigned int posX, posY, width, height, mode;
    float frameRate;
    unsigned int timeoutMs, signaling, frameNumber;
    int brightness, gain, shutter;
    int autoBrightness, autoGain, autoShutter;
    unsigned int tPosX, tPosY, tWidth, tHeight, tFrameRate;
    int tGain, tShutter;
    struct timespec next;
} Context;

static BSUSBCaptureInfo info = { SERIAL, MODEL, SENSOR_W, SENSOR_H, 12 };

void *new(unsigned int size) { return calloc(1, size ? size : 1); }
void delete(void *p) { free(p); }

int _DllMainCRTStartup(void *h, unsigned int reason, void *reserved) { (void)h; (void)reason; (void)reserved; return 1; }

const char *bsusbcaptureErrorToString(int error) { return error >= 0 && error <= ERR_IMAGE ? messages[error] : "Unknown error"; }

int bsusbcaptureGetLibraryVersion(void) { return 100; }

int bsusbcaptureBusCameraCount(unsigned int *count) { *count = 1; return OK; }

BSUSBCaptureInfo *bq(int cameraNumber, unsigned int *sn, int *model)
{
    if (cameraNumber != 0)
        return NULL;
    *sn = info.serialNumber;
    *model = info.model;
    return &info;
}

BSUSBCaptureInfo *br(void *ctx, int *resultCode)
{
    Context *c = ctx;
    *resultCode = c && c->initialized ? OK : ERR_NO_CAMERA;
    return *resultCode == OK ? &info : NULL;
}

int bsusbcaptureCreateContext(void **ctx)
{
    Context *c = calloc(1, sizeof(Context));
    if (c == NULL)
        return ERR_ARGUMENT;
    c->width = SENSOR_W;
    c->height = SENSOR_H;
    c->frameRate = 30.0f;
    c->timeoutMs = 1000;
    c->shutter = 10;
    c->tWidth = SENSOR_W;
    c->tHeight = SENSOR_H;
    *ctx = c;
    return OK;
}

int bsusbcaptureDestroyContext(void *ctx) { free(ctx); return OK; }

int bsusbcaptureInitialize(void *ctx, unsigned int signaling)
{
    Context *c = ctx;
    c->signaling = signaling;
    c->initialized = 1;
    return OK;
}

static int area_fits(unsigned int x, unsigned int y, unsigned int w, unsigned int h)
{
    return w > 0 && h > 0 && w % 2 == 0 && x + w <= SENSOR_W && y + h <= SENSOR_H;
}

int bsusbcaptureCheckVideoMode(void *ctx, int width, int height, _Bool *supported)
{
    (void)ctx;
    *supported = width > 0 && height > 0 && area_fits(0, 0, width, height);
    return OK;
}

/* A video mode is a window of the given size centred on the sensor. */
int bsusbcaptureSetCurrentVideoMode(void *ctx, int width, int height)
{
    Context *c = ctx;
    if (width <= 0 || height <= 0 || !area_fits(0, 0, width, height))
        return ERR_ARGUMENT;
    c->posX = (SENSOR_W - width) / 2;
    c->posY = (SENSOR_H - height) / 2;
    c->width = width;
    c->height = height;
    return OK;
}

int bsusbcaptureGetCurrentVideoMode(void *ctx, int *width, int *height)
{
    Context *c = ctx;
    *width = c->width;
    *height = c->height;
    return OK;
}

/* mode: 0 = 8-bit pixels, 1 = 12-bit, 2 = 12 bits padded to 16; both 12-bit modes deliver 16-bit words
   with the value left-aligned, the scale on which the program reads them (dark level = setting * 16). */
int bsusbcaptureStartCustomImage(void *ctx, unsigned int posX, unsigned int posY, unsigned int width,
                                 unsigned int height, unsigned int mode, float frameRate)
{
    Context *c = ctx;
    if (!c->initialized)
        return ERR_NO_CAMERA;
    if (!area_fits(posX, posY, width, height) || mode > 2 || frameRate <= 0.0f || frameRate > 60.0f)
        return ERR_ARGUMENT;
    c->posX = posX;
    c->posY = posY;
    c->width = width;
    c->height = height;
    c->mode = mode;
    c->frameRate = frameRate;
    c->triggered = 0;
    return OK;
}

int bsusbcaptureSetGrabTimeout(void *ctx, unsigned int milliseconds)
{
    ((Context *)ctx)->timeoutMs = milliseconds;
    return OK;
}

int bsusbcaptureStart(void *ctx)
{
    Context *c = ctx;
    if (!c->initialized)
        return ERR_NO_CAMERA;
    c->streaming = 1;
    clock_gettime(CLOCK_MONOTONIC, &c->next);
    return OK;
}

int bsusbcaptureStop(void *ctx)
{
    ((Context *)ctx)->streaming = 0;
    return OK;
}

double bsusbcaptureGain2DB(void *ctx, int gain) { (void)ctx; return gain / 10.0; }
int bsusbcaptureDB2Gain(void *ctx, double dB) { (void)ctx; return (int)lround(dB * 10.0); }
double bsusbcaptureShutterSpeed2Ms(void *ctx, int shutterSpeed) { (void)ctx; return shutterSpeed / 10.0; }
int bsusbcaptureMs2ShutterSpeed(void *ctx, double ms) { (void)ctx; return (int)lround(ms * 10.0); }

/* Waits for the next frame period (forever when triggered, as no trigger source is attached),
   then delivers the frame. */
int bsusbcaptureGrabImage(void *ctx, BSUSBCaptureImage *image)
{
    Context *c = ctx;
    unsigned int bpp, maxValue, x, y;
    unsigned char *data;
    if (!c->streaming)
        return ERR_NOT_STARTED;
    if (c->triggered)
    {
        standin_sleep_ms(c->timeoutMs);
        return ERR_TIMEOUT;
    }
    if (standin_wait_frame(&c->next, 1000.0 / c->frameRate, c->timeoutMs) != 0)
        return ERR_TIMEOUT;

    bpp = c->mode == 0 ? 1 : 2;
    maxValue = c->mode == 0 ? 255 : 4095;
    data = realloc(image->data, (size_t)c->width * c->height * bpp);
    if (data == NULL)
        return ERR_ARGUMENT;
    image->data = data;
    image->width = c->width;
    image->height = c->height;
    image->rowBytes = c->width * bpp;
    image->pixelFormat = c->mode;
    if (standin_fill(data, c->width, c->height, image->rowBytes, bpp, maxValue, c->posX, c->posY,
                     (c->shutter / 10.0) * pow(10.0, c->gain / 200.0)) != 0)
        return ERR_IMAGE;
    if (c->mode != 0)
        for (y = 0; y < c->height; y++)
            for (x = 0; x < c->width; x++)
                ((unsigned short *)(data + (size_t)y * image->rowBytes))[x] <<= 4;
    image->frameNumber = ++c->frameNumber;
    return OK;
}

/* Unpacks pairs of 12-bit pixels (3 bytes: low 8 bits of the first, its high 4 bits with the low
   4 of the second, the second's high 8) into 16-bit words. */
int bsusbcaptureUnpack12(unsigned char *data, int loops, unsigned char *buffer, int *rowBytes)
{
    unsigned short *out = (unsigned short *)buffer;
    int i;
    for (i = 0; i < loops; i++, data += 3)
    {
        *out++ = (unsigned short)(data[0] | (data[1] & 0x0F) << 8);
        *out++ = (unsigned short)(data[1] >> 4 | data[2] << 4);
    }
    *rowBytes = loops * 4;
    return OK;
}

int bsusbcaptureGetCameraPixelSize(void *ctx, double *width, double *height)
{
    (void)ctx;
    *width = PIXEL_UM;
    *height = PIXEL_UM;
    return OK;
}

static int set_value(int *field, int *autoField, int value, int automatic, int min, int max)
{
    if (value < min || value > max)
        return ERR_ARGUMENT;
    *field = value;
    *autoField = automatic != 0;
    return OK;
}

static int get_range(int *min, int *max, int *step, _Bool *automatic, int lo, int hi)
{
    *min = lo;
    *max = hi;
    *step = 1;
    *automatic = 1;
    return OK;
}

/* a by-value bool arrives as a 4-byte BOOL; bool* out-parameters are one byte */
int bsusbcaptureSetCameraBrightness(void *ctx, int v, int a) { Context *c = ctx; return set_value(&c->brightness, &c->autoBrightness, v, a, 0, 255); }
int bsusbcaptureSetCameraGain(void *ctx, int v, int a) { Context *c = ctx; return set_value(&c->gain, &c->autoGain, v, a, 0, 240); }
int bsusbcaptureSetCameraShutter(void *ctx, int v, int a) { Context *c = ctx; return set_value(&c->shutter, &c->autoShutter, v, a, 1, 10000); }
int bsusbcaptureGetCameraBrightness(void *ctx, int *v, _Bool *a) { Context *c = ctx; *v = c->brightness; *a = c->autoBrightness; return OK; }
int bsusbcaptureGetCameraGain(void *ctx, int *v, _Bool *a) { Context *c = ctx; *v = c->gain; *a = c->autoGain; return OK; }
int bsusbcaptureGetCameraShutter(void *ctx, int *v, _Bool *a) { Context *c = ctx; *v = c->shutter; *a = c->autoShutter; return OK; }
int bsusbcaptureGetCameraBrightnessRange(void *ctx, int *mn, int *mx, int *st, _Bool *a) { (void)ctx; return get_range(mn, mx, st, a, 0, 255); }
int bsusbcaptureGetCameraGainRange(void *ctx, int *mn, int *mx, int *st, _Bool *a) { (void)ctx; return get_range(mn, mx, st, a, 0, 240); }
int bsusbcaptureGetCameraShutterRange(void *ctx, int *mn, int *mx, int *st, _Bool *a) { (void)ctx; return get_range(mn, mx, st, a, 1, 10000); }

int bsusbcaptureGetCameraTrigger(void *ctx, unsigned int *posX, unsigned int *posY, unsigned int *width,
                                 unsigned int *height, unsigned int *mode, int *gain, int *shutterSpeed,
                                 unsigned int *frameRate)
{
    Context *c = ctx;
    *posX = c->tPosX;
    *posY = c->tPosY;
    *width = c->tWidth;
    *height = c->tHeight;
    *mode = c->mode;
    *gain = c->tGain;
    *shutterSpeed = c->tShutter;
    *frameRate = c->tFrameRate;
    return OK;
}

int bsusbcaptureSetCameraTrigger(void *ctx, unsigned int posX, unsigned int posY, unsigned int width,
                                 unsigned int height, int gain, int shutterSpeed, unsigned int frameRate)
{
    Context *c = ctx;
    if (!area_fits(posX, posY, width, height))
        return ERR_ARGUMENT;
    c->tPosX = posX;
    c->tPosY = posY;
    c->tWidth = width;
    c->tHeight = height;
    c->tGain = gain;
    c->tShutter = shutterSpeed;
    c->tFrameRate = frameRate;
    c->triggered = 1;
    return OK;
}
