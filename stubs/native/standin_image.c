/*
 * Stands in for the image sensor behind the capture libraries (libBeamStarUSBAPI.so,
 * libpgrflycapture.so): a grabbed frame is the binary PGM (P5, 8- or 16-bit) named by the
 * environment variable CAMERA_STANDIN_IMAGE, read at each grab, or, without it, a Gaussian spot
 * computed for the frame size. Frames come at the sensor's frame rate.
 */
#include <stdio.h>
#include <stdlib.h>
#include <ctype.h>
#include <math.h>
#include <errno.h>
#include "standin_image.h"

/* Reads the next header number of a PGM, skipping white space and # comments. */
static int pgm_number(FILE *f, int *value)
{
    int c = fgetc(f);
    while (c != EOF && (isspace(c) || c == '#'))
    {
        if (c == '#')
            while (c != EOF && c != '\n')
                c = fgetc(f);
        c = fgetc(f);
    }
    if (c == EOF || !isdigit(c))
        return -1;
    *value = 0;
    while (c != EOF && isdigit(c))
    {
        *value = *value * 10 + (c - '0');
        c = fgetc(f);
    }
    return 0; /* the single white space after the number is consumed */
}

static void put_pixel(unsigned char *dst, int rowBytes, int bytesPerPixel, int x, int y, unsigned int v)
{
    if (bytesPerPixel == 2)
        ((unsigned short *)(dst + (size_t)y * rowBytes))[x] = (unsigned short)v;
    else
        dst[(size_t)y * rowBytes + x] = (unsigned char)v;
}

static int fill_from_pgm(const char *name, unsigned char *dst, int width, int height, int rowBytes,
                         int bytesPerPixel, int maxValue, int offX, int offY)
{
    FILE *f = fopen(name, "rb");
    int w, h, maxval, x, y, sampleBytes;
    unsigned char *data;
    if (f == NULL)
        return -1;
    if (fgetc(f) != 'P' || fgetc(f) != '5' || pgm_number(f, &w) || pgm_number(f, &h) ||
        pgm_number(f, &maxval) || w <= 0 || h <= 0 || maxval <= 0 || maxval > 65535)
    {
        fclose(f);
        return -1;
    }
    sampleBytes = maxval > 255 ? 2 : 1;
    data = malloc((size_t)w * h * sampleBytes);
    if (data == NULL || fread(data, (size_t)w * sampleBytes, h, f) != (size_t)h)
    {
        free(data);
        fclose(f);
        return -1;
    }
    fclose(f);
    for (y = 0; y < height; y++)
        for (x = 0; x < width; x++)
        {
            int sx = x + offX, sy = y + offY;
            unsigned int v = 0;
            if (sx < w && sy < h)
            {
                const unsigned char *p = data + ((size_t)sy * w + sx) * sampleBytes;
                v = sampleBytes == 2 ? (unsigned int)(p[0] << 8 | p[1]) : p[0]; /* PGM is big-endian */
                if (v > (unsigned int)maxval)
                    v = maxval;
                /* rescaled only when the image's range differs from the frame's */
                if (maxval != maxValue)
                    v = (unsigned int)(((unsigned long)v * maxValue + maxval / 2) / maxval);
            }
            put_pixel(dst, rowBytes, bytesPerPixel, x, y, v);
        }
    free(data);
    return 0;
}

int standin_fill(unsigned char *dst, int width, int height, int rowBytes, int bytesPerPixel,
                 int maxValue, int offX, int offY, double brightness)
{
    const char *name = getenv("CAMERA_STANDIN_IMAGE");
    double cx, cy, sigma, peak;
    int x, y;
    if (name != NULL && name[0] != '\0')
        return fill_from_pgm(name, dst, width, height, rowBytes, bytesPerPixel, maxValue, offX, offY);
    /* A round spot centred in the frame, its 1/e^2 radius a quarter of the smaller side. */
    cx = (width - 1) / 2.0;
    cy = (height - 1) / 2.0;
    sigma = (width < height ? width : height) / 8.0;
    peak = 0.8 * maxValue * brightness;
    for (y = 0; y < height; y++)
        for (x = 0; x < width; x++)
        {
            double r2 = (x - cx) * (x - cx) + (y - cy) * (y - cy);
            double v = peak * exp(-r2 / (2.0 * sigma * sigma));
            put_pixel(dst, rowBytes, bytesPerPixel, x, y, (unsigned int)(v > maxValue ? maxValue : v + 0.5));
        }
    return 0;
}

static double ms_until(const struct timespec *t)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (t->tv_sec - now.tv_sec) * 1000.0 + (t->tv_nsec - now.tv_nsec) / 1e6;
}

void standin_sleep_ms(double ms)
{
    struct timespec d;
    if (ms <= 0)
        return;
    d.tv_sec = (time_t)(ms / 1000.0);
    d.tv_nsec = (long)((ms - d.tv_sec * 1000.0) * 1e6);
    while (nanosleep(&d, &d) == -1 && errno == EINTR)
        ;
}

int standin_wait_frame(struct timespec *next, double periodMs, unsigned int timeoutMs)
{
    double wait = ms_until(next);
    if (wait > timeoutMs)
    {
        standin_sleep_ms(timeoutMs);
        return -1;
    }
    standin_sleep_ms(wait);
    next->tv_nsec += (long)(periodMs * 1e6);
    next->tv_sec += next->tv_nsec / 1000000000L;
    next->tv_nsec %= 1000000000L;
    if (ms_until(next) < -periodMs)
        clock_gettime(CLOCK_MONOTONIC, next); /* fell behind: restart the clock */
    return 0;
}
