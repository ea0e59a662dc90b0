/*
 * Stands in for the image sensor behind the capture libraries (libBeamStarUSBAPI.so,
 * libpgrflycapture.so): a grabbed frame is the binary PGM (P5, 8- or 16-bit) named by the
 * environment variable CAMERA_STANDIN_IMAGE, read at each grab, or, without it, a Gaussian spot
 * computed for the frame size.
 */
#ifndef STANDIN_IMAGE_H
#define STANDIN_IMAGE_H

/* Fills a width x height frame of 1 or 2 bytes per pixel (row stride rowBytes) with values
   0..maxValue. The frame's (0,0) is the image's (offX,offY). brightness scales the computed spot
   (1.0 = 80% of maxValue). Returns 0, or -1 when the named image cannot be read. */
int standin_fill(unsigned char *dst, int width, int height, int rowBytes, int bytesPerPixel,
                 int maxValue, int offX, int offY, double brightness);

#endif
