/*
 * Stand-in for the Windows desktop that mdlWin32.vb calls through user32 and gdi32. It is not
 * Windows: it gives the seven entry points the Magnifier uses (GetDesktopWindow, GetDC, ReleaseDC,
 * BitBlt, GetCursorInfo, GetIconInfo, DeleteObject) a working form on this machine's X display,
 * for Mono. Mono's dllmap points those entry points here (see build.sh and run-magnifier.sh).
 *
 * Under Mono a Graphics' HDC is libgdiplus's graphics pointer, whose second field is the cairo
 * context drawing into the bitmap; an icon or cursor handle is a libgdiplus bitmap.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/extensions/Xfixes.h>
#include <stdlib.h>

typedef int BOOL;
typedef struct { int cbSize, flags; void *hCursor; int x, y; } CURSORINFO;
typedef struct { BOOL fIcon; int xHotspot, yHotspot; void *hbmMask, *hbmColor; } ICONINFO;

/* The parts of cairo and libgdiplus used here, declared so that no -dev package is needed. */
typedef struct _cairo cairo_t;
typedef struct _cairo_surface cairo_surface_t;
extern cairo_surface_t *cairo_get_target(cairo_t *cr);
extern int cairo_surface_get_type(cairo_surface_t *surface);
extern void cairo_surface_flush(cairo_surface_t *surface);
extern void cairo_surface_mark_dirty(cairo_surface_t *surface);
extern unsigned char *cairo_image_surface_get_data(cairo_surface_t *surface);
extern int cairo_image_surface_get_stride(cairo_surface_t *surface);
extern int cairo_image_surface_get_width(cairo_surface_t *surface);
extern int cairo_image_surface_get_height(cairo_surface_t *surface);

extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
extern int GdipCloneImage(void *image, void **clone);
extern int GdipDisposeImage(void *image);

#define SRCCOPY 0xCC0020
#define NOTSRCCOPY 0x330008
#define WHITENESS 0xFF0062
#define PixelFormat32bppARGB 0x26200A
#define OPAQUE 0xFF000000u

static Display *display;
static char screen_dc;                 /* the one device context on the whole screen */
static void *cursor;                   /* the current cursor's bitmap, replaced when it changes */
static unsigned long cursor_serial;
static int cursor_xhot, cursor_yhot;

static Display *open_display(void)
{
    if (!display)
        display = XOpenDisplay(NULL);
    return display;
}

void *GetDesktopWindow(void)
{
    return open_display() ? (void *)DefaultRootWindow(display) : NULL;
}

void *GetDC(void *hwnd)
{
    return open_display() && (hwnd == NULL || (Window)hwnd == DefaultRootWindow(display)) ? &screen_dc : NULL;
}

int ReleaseDC(void *hwnd, void *hdc)
{
    return hdc == &screen_dc;
}

/* The image surface that a libgdiplus graphics draws into, or NULL. */
static cairo_surface_t *graphics_surface(void *hdc)
{
    cairo_surface_t *surface;
    if (hdc == NULL || hdc == &screen_dc || *(int *)hdc != 0)
        return NULL;
    surface = cairo_get_target(((cairo_t **)hdc)[1]);
    if (surface == NULL || cairo_surface_get_type(surface) != 0)
        return NULL;
    cairo_surface_flush(surface);
    return surface;
}

/* The pixel at (x, y) of an image surface, or NULL outside it. */
static unsigned int *pixel_at(cairo_surface_t *surface, int x, int y)
{
    if (x < 0 || y < 0 || x >= cairo_image_surface_get_width(surface) || y >= cairo_image_surface_get_height(surface))
        return NULL;
    return (unsigned int *)(cairo_image_surface_get_data(surface) + y * cairo_image_surface_get_stride(surface)) + x;
}

/* Reads a w by h block at (x, y) of the screen or of a bitmap; what lies outside stays black. */
static unsigned int *read_block(void *hdc, int x, int y, int w, int h)
{
    unsigned int *block = malloc(sizeof *block * w * h), *pixel;
    cairo_surface_t *surface;
    int i, j;
    if (block == NULL)
        return NULL;
    for (j = 0; j < w * h; j++)
        block[j] = OPAQUE;
    if (hdc == &screen_dc) {
        int screen = DefaultScreen(display);
        int left = x < 0 ? 0 : x, top = y < 0 ? 0 : y;
        int right = x + w < DisplayWidth(display, screen) ? x + w : DisplayWidth(display, screen);
        int bottom = y + h < DisplayHeight(display, screen) ? y + h : DisplayHeight(display, screen);
        XImage *image;
        if (left >= right || top >= bottom)
            return block;
        image = XGetImage(display, DefaultRootWindow(display), left, top, right - left, bottom - top, AllPlanes, ZPixmap);
        if (image == NULL)
            return block;
        for (j = top; j < bottom; j++)
            for (i = left; i < right; i++)
                block[(j - y) * w + i - x] = OPAQUE | (XGetPixel(image, i - left, j - top) & 0xFFFFFF);
        XDestroyImage(image);
    } else if ((surface = graphics_surface(hdc)) != NULL) {
        for (j = 0; j < h; j++)
            for (i = 0; i < w; i++)
                if ((pixel = pixel_at(surface, x + i, y + j)) != NULL)
                    block[j * w + i] = *pixel;
    }
    return block;
}

BOOL BitBlt(void *hdcDest, int x, int y, int w, int h, void *hdcSrc, int xSrc, int ySrc, unsigned int rop)
{
    cairo_surface_t *surface = graphics_surface(hdcDest);
    unsigned int *block = NULL, *pixel;
    int i, j;
    rop &= 0xFFFFFF; /* CAPTUREBLT and NOMIRRORBITMAP change nothing here */
    if (surface == NULL || w <= 0 || h <= 0 || !open_display())
        return 0;
    if (rop == SRCCOPY || rop == NOTSRCCOPY) {
        if ((block = read_block(hdcSrc, xSrc, ySrc, w, h)) == NULL)
            return 0;
    } else if (rop != WHITENESS) {
        return 0;
    }
    for (j = 0; j < h; j++)
        for (i = 0; i < w; i++)
            if ((pixel = pixel_at(surface, x + i, y + j)) != NULL)
                *pixel = rop == WHITENESS ? 0xFFFFFFFFu : rop == SRCCOPY ? block[j * w + i] : OPAQUE | ~block[j * w + i];
    free(block);
    cairo_surface_mark_dirty(surface);
    return 1;
}

/* A new libgdiplus bitmap holding a copy of w by h ARGB pixels. */
static void *new_bitmap(int w, int h, unsigned int *pixels)
{
    void *view = NULL, *bitmap = NULL;
    if (GdipCreateBitmapFromScan0(w, h, w * 4, PixelFormat32bppARGB, pixels, &view) == 0) {
        GdipCloneImage(view, &bitmap);
        GdipDisposeImage(view);
    }
    return bitmap;
}

BOOL GetCursorInfo(CURSORINFO *info)
{
    XFixesCursorImage *image;
    int i;
    if (info == NULL || info->cbSize != sizeof *info || !open_display() || (image = XFixesGetCursorImage(display)) == NULL)
        return 0;
    if (cursor == NULL || image->cursor_serial != cursor_serial) {
        unsigned int *pixels = malloc(sizeof *pixels * image->width * image->height);
        if (pixels == NULL) {
            XFree(image);
            return 0;
        }
        /* XFixes gives premultiplied alpha; a bitmap in PixelFormat32bppARGB takes it straight */
        for (i = 0; i < image->width * image->height; i++) {
            unsigned int p = (unsigned int)image->pixels[i], a = p >> 24;
            pixels[i] = a == 0 ? 0 : a << 24 | ((p >> 16 & 255) * 255 / a) << 16 | ((p >> 8 & 255) * 255 / a) << 8 | (p & 255) * 255 / a;
        }
        if (cursor != NULL)
            GdipDisposeImage(cursor);
        cursor = new_bitmap(image->width, image->height, pixels);
        free(pixels);
        cursor_serial = image->cursor_serial;
        cursor_xhot = image->xhot;
        cursor_yhot = image->yhot;
    }
    info->flags = cursor != NULL;  /* CURSOR_SHOWING */
    info->hCursor = cursor;
    info->x = image->x;
    info->y = image->y;
    XFree(image);
    return cursor != NULL;
}

/* No GDI objects are made here (GetIconInfo hands out none), so there is nothing to delete. */
BOOL DeleteObject(void *object)
{
    return 0;
}

/* The hotspot only: the form deletes hbmMask and hbmColor unread, so none are made. */
BOOL GetIconInfo(void *icon, ICONINFO *info)
{
    if (icon == NULL || icon != cursor || info == NULL)
        return 0;
    info->fIcon = 0;
    info->xHotspot = cursor_xhot;
    info->yHotspot = cursor_yhot;
    info->hbmMask = info->hbmColor = NULL;
    return 1;
}
