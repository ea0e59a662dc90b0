/*
 * Stands in for the image sensor behind the capture libraries (libBeamStarUSBAPI.so,
 * libpgrflycapture.so): a grabbed frame is the binary PGM (P5, 8- or 16-bit) named by the
 * environment variable CAMERA_STANDIN_IMAGE, read at each grab, or, without it, a Gaussian spot
 * computed for the frame size. Frames come at the sensor's frame rate.
 */
#ifndef STANDIN_IMAGE_H
#define STANDIN_IMAGE_H

#include <time.h>

/* Fills a width x height frame of 1 or 2 bytes per pixel (row stride rowBytes) with values
   0..maxValue. The frame's (0,0) is the image's (offX,offY). brightness scales the computed spot
   (1.0 = 80% of maxValue). Returns 0, or -1 when the named image cannot be read. */
int standin_fill(unsigned char *dst, int width, int height, int rowBytes, int bytesPerPixel,
                 int maxValue, int offX, int offY, double brightness);

/* Sleeps ms milliseconds (nothing when ms <= 0). */
void standin_sleep_ms(double ms);

/* Waits for the frame due at *next (CLOCK_MONOTONIC) and moves *next on by periodMs, restarting
   the clock when it fell more than a period behind. Returns 0, or -1 after waiting timeoutMs when
   the frame is due later than that. */
int standin_wait_frame(struct timespec *next, double periodMs, unsigned int timeoutMs);

#endif
