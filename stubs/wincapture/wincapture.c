/*
 * Stand-in for the Windows window-capture functions of gdi32.dll and user32.dll that
 * 005_CALVATRA/src/Util.vb declares for Util.CaptureWindow: GetWindowDC, GetWindowRect,
 * ReleaseDC (user32) and CreateCompatibleDC, CreateCompatibleBitmap, SelectObject, BitBlt,
 * DeleteDC, DeleteObject (gdi32), with the signatures of those declarations.
 * valsalio.exe.config maps gdi32.dll and user32.dll to this library.
 *
 * Under Mono's X11 driver a control's handle is its client X window, and its parent is the
 * window Mono draws the frame and caption into, so that parent is the "whole window" of
 * GetWindowDC/GetWindowRect.  BitBlt reads the pixels shown on the X server ($DISPLAY) at that
 * window's place, as a window DC does.  An HBITMAP is a libgdiplus bitmap made with
 * GdipCreateBitmapFromScan0, which Mono's Bitmap.FromHbitmap copies.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

#define EXPORT __attribute__((visibility("default")))

#define SRCCOPY 0x00CC0020
#define ImageLockModeReadWrite 3
#define PixelFormat32bppRGB 0x22009

typedef struct { int32_t left, top, right, bottom; } RECT;

/* GDI+ BitmapData; libgdiplus may fill a few more fields after these. */
typedef struct { uint32_t width, height; int32_t stride; int32_t format; void *scan0; uintptr_t reserved; char rest[128]; } BitmapData;
typedef struct { int32_t x, y, width, height; } GpRect;

/* A device context: a window DC shows an X window, a memory DC holds the selected bitmap. */
typedef struct { Window window; void *bitmap; } DC;

static Display *display;
static int (*CreateBitmapFromScan0)(int, int, int, int, void *, void **);
static int (*DisposeImage)(void *);
static int (*GetImageWidth)(void *, unsigned *);
static int (*GetImageHeight)(void *, unsigned *);
static int (*LockBits)(void *, const GpRect *, unsigned, int, BitmapData *);
static int (*UnlockBits)(void *, BitmapData *);
static int xerror;

static int record_error(Display *d, XErrorEvent *e) { (void)d; (void)e; xerror = 1; return 0; }

static int open_libraries(void)
{
    void *gdiplus;
    if (!display)
        display = XOpenDisplay(NULL);
    if (!CreateBitmapFromScan0 && (gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY))) {
        DisposeImage = dlsym(gdiplus, "GdipDisposeImage");
        GetImageWidth = dlsym(gdiplus, "GdipGetImageWidth");
        GetImageHeight = dlsym(gdiplus, "GdipGetImageHeight");
        LockBits = dlsym(gdiplus, "GdipBitmapLockBits");
        UnlockBits = dlsym(gdiplus, "GdipBitmapUnlockBits");
        CreateBitmapFromScan0 = dlsym(gdiplus, "GdipCreateBitmapFromScan0");
    }
    return display && CreateBitmapFromScan0;
}

/* The whole window of a handle and its outer bounds on the root window; X errors (a handle that
   is no window) are caught here and make it fail, and the previous error handler is put back. */
static int whole_window(Window handle, Window *whole, RECT *rect)
{
    Window root, parent, *children = NULL, child;
    unsigned count;
    XWindowAttributes attr;
    int x, y, ok;
    int (*previous)(Display *, XErrorEvent *) = XSetErrorHandler(record_error);

    xerror = 0;
    ok = XQueryTree(display, handle, &root, &parent, &children, &count);
    if (children)
        XFree(children);
    if (ok && !xerror) {
        *whole = (parent == root) ? handle : parent;
        ok = XGetWindowAttributes(display, *whole, &attr)
             && XTranslateCoordinates(display, *whole, root, 0, 0, &x, &y, &child);
    }
    XSync(display, False);
    XSetErrorHandler(previous);
    if (!ok || xerror)
        return 0;
    rect->left = x;
    rect->top = y;
    rect->right = x + attr.width;
    rect->bottom = y + attr.height;
    return 1;
}

EXPORT void *GetWindowDC(void *hWnd)
{
    DC *dc;
    RECT rect;
    Window whole;
    if (!open_libraries() || !whole_window((Window)(uintptr_t)hWnd, &whole, &rect))
        return NULL;
    dc = calloc(1, sizeof(DC));
    dc->window = whole;
    return dc;
}

EXPORT intptr_t GetWindowRect(void *hWnd, RECT *rect)
{
    Window whole;
    return open_libraries() && whole_window((Window)(uintptr_t)hWnd, &whole, rect);
}

EXPORT intptr_t ReleaseDC(void *hWnd, void *hDC)
{
    (void)hWnd;
    free(hDC);
    return hDC != NULL;
}

EXPORT void *CreateCompatibleDC(void *hDC)
{
    (void)hDC;
    return calloc(1, sizeof(DC));
}

EXPORT int32_t DeleteDC(void *hDC)
{
    free(hDC);
    return hDC != NULL;
}

EXPORT void *CreateCompatibleBitmap(void *hDC, int32_t nWidth, int32_t nHeight)
{
    void *bitmap = NULL;
    (void)hDC;
    if (nWidth <= 0 || nHeight <= 0 || !open_libraries()
        || CreateBitmapFromScan0(nWidth, nHeight, 0, PixelFormat32bppRGB, NULL, &bitmap) != 0)
        return NULL;
    return bitmap;
}

EXPORT void *SelectObject(void *hDC, void *hObject)
{
    DC *dc = hDC;
    void *last;
    if (!dc)
        return NULL;
    last = dc->bitmap;
    dc->bitmap = hObject;
    return last;
}

EXPORT int32_t DeleteObject(void *hObject)
{
    return hObject && open_libraries() && DisposeImage(hObject) == 0;
}

static unsigned channel(unsigned long pixel, unsigned long mask)
{
    unsigned shift = 0;
    if (!mask)
        return 0;
    while (!(mask & 1)) {
        mask >>= 1;
        shift++;
    }
    return (unsigned)(((pixel >> shift) & mask) * 255 / mask);
}

/* Copies the pixels shown at the source window into the bitmap selected in the destination DC. */
EXPORT int32_t BitBlt(void *hObject, int32_t nXDest, int32_t nYDest, int32_t nWidth, int32_t nHeight,
                      void *hObjectSource, int32_t nXSrc, int32_t nYSrc, int32_t dwRop)
{
    DC *dest = hObject, *src = hObjectSource;
    Window root = 0, child;
    XWindowAttributes attr;
    XImage *image;
    BitmapData data;
    GpRect area;
    unsigned bw, bh;
    int x, y, sx, sy, i, j, ok;
    int (*previous)(Display *, XErrorEvent *);

    if (!dest || !dest->bitmap || !src || !src->window || dwRop != SRCCOPY || !open_libraries())
        return 0;
    GetImageWidth(dest->bitmap, &bw);
    GetImageHeight(dest->bitmap, &bh);

    previous = XSetErrorHandler(record_error);
    xerror = 0;
    ok = XGetWindowAttributes(display, src->window, &attr)
         && XTranslateCoordinates(display, src->window, root = attr.root, nXSrc, nYSrc, &sx, &sy, &child);
    XSync(display, False);
    XSetErrorHandler(previous);
    if (!ok || xerror)
        return 0;

    /* Clip to the screen and to the bitmap; what lies outside keeps the bitmap's pixels. */
    x = nXDest;
    y = nYDest;
    if (sx < 0) { x -= sx; nWidth += sx; sx = 0; }
    if (sy < 0) { y -= sy; nHeight += sy; sy = 0; }
    if (x < 0) { sx -= x; nWidth += x; x = 0; }
    if (y < 0) { sy -= y; nHeight += y; y = 0; }
    if (sx + nWidth > DisplayWidth(display, DefaultScreen(display)))
        nWidth = DisplayWidth(display, DefaultScreen(display)) - sx;
    if (sy + nHeight > DisplayHeight(display, DefaultScreen(display)))
        nHeight = DisplayHeight(display, DefaultScreen(display)) - sy;
    if (x + nWidth > (int)bw)
        nWidth = (int)bw - x;
    if (y + nHeight > (int)bh)
        nHeight = (int)bh - y;
    if (nWidth <= 0 || nHeight <= 0)
        return 1;

    image = XGetImage(display, root, sx, sy, nWidth, nHeight, AllPlanes, ZPixmap);
    if (!image)
        return 0;
    /* The whole bitmap is locked: libgdiplus hands back the bitmap's first row for any area. */
    area.x = 0;
    area.y = 0;
    area.width = (int)bw;
    area.height = (int)bh;
    if (LockBits(dest->bitmap, &area, ImageLockModeReadWrite, PixelFormat32bppRGB, &data) != 0) {
        XDestroyImage(image);
        return 0;
    }
    for (j = 0; j < nHeight; j++) {
        uint32_t *row = (uint32_t *)((char *)data.scan0 + (intptr_t)(y + j) * data.stride) + x;
        for (i = 0; i < nWidth; i++) {
            unsigned long pixel = XGetPixel(image, i, j);
            row[i] = 0xFF000000u | channel(pixel, image->red_mask) << 16
                     | channel(pixel, image->green_mask) << 8 | channel(pixel, image->blue_mask);
        }
    }
    UnlockBits(dest->bitmap, &data);
    XDestroyImage(image);
    return 1;
}
