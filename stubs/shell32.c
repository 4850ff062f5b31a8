/*
 * Stand-in for the Windows shell (shell32.dll) and for DestroyIcon of user32.dll under Mono.
 * It is not the Windows shell: it serves only the three calls the program makes, and is built
 * into libshell32.so and libuser32.so, where Mono looks for "shell32.dll" and "user32.dll".
 *
 * An icon handle here is a libgdiplus image, as Mono's Icon.FromHandle takes it.
 */
#include <stddef.h>

typedef unsigned short gunichar2;
typedef void GpImage;

/* Prototypes of libgdiplus and glib, whose headers are not installed. */
extern int GdiplusStartup(size_t *token, const void *input, void *output);
extern int GdipCreateBitmapFromFile(const gunichar2 *fileName, GpImage **bitmap);
extern int GdipGetImageThumbnail(GpImage *image, unsigned int width, unsigned int height,
                                 GpImage **thumbnail, void *callback, void *callbackData);
extern int GdipDisposeImage(GpImage *image);
extern gunichar2 *g_utf8_to_utf16(const char *str, long len, long *itemsRead, long *itemsWritten,
                                  void **error);
extern void g_free(void *memory);

enum { Ok = 0, GdiplusNotInitialized = 18 };

/* The shell is told that file associations changed: there is nothing to notify here. */
void SHChangeNotify(int eventId, unsigned int flags, const void *item1, const void *item2)
{
}

static int LoadImage(const gunichar2 *name, GpImage **image)
{
    int status = GdipCreateBitmapFromFile(name, image);

    if (status == GdiplusNotInitialized) {
        /* Version 1, no debug callback, background thread, external codecs. */
        struct { unsigned int version; void *callback; int noThread; int noCodecs; } input = { 1, NULL, 0, 0 };
        size_t token;

        GdiplusStartup(&token, &input, NULL);
        status = GdipCreateBitmapFromFile(name, image);
    }
    return status;
}

/*
 * Gives a 32x32 large and a 16x16 small image of an image file (ico, png, bmp) at index 0.
 * Mono passes the file name as UTF-8. Returns how many icons it gave: 1, or 0 for any other
 * file or index.
 */
unsigned int ExtractIconEx(const char *fileName, int iconIndex, GpImage **large, GpImage **small,
                           unsigned int icons)
{
    GpImage *image = NULL;
    gunichar2 *name;
    int status;

    if (fileName == NULL || iconIndex != 0 || icons == 0)
        return 0;

    name = g_utf8_to_utf16(fileName, -1, NULL, NULL, NULL);
    if (name == NULL)
        return 0;
    status = LoadImage(name, &image);
    g_free(name);
    if (status != Ok)
        return 0;

    if (large != NULL && GdipGetImageThumbnail(image, 32, 32, large, NULL, NULL) != Ok)
        *large = NULL;
    if (small != NULL && GdipGetImageThumbnail(image, 16, 16, small, NULL, NULL) != Ok)
        *small = NULL;
    GdipDisposeImage(image);
    return 1;
}

/* Disposes an image handed out by ExtractIconEx. */
int DestroyIcon(GpImage *icon)
{
    return icon != NULL && GdipDisposeImage(icon) == Ok;
}
