/* Part of the stand-in for the printer "Microsoft Print to PDF". Mono draws a printed page with
 * libgdiplus into the PostScript file that the printer receives, but this libgdiplus places text on
 * such a page in points while it places lines, shapes and images in the page unit (hundredths of
 * an inch), so text lands 100/72 too far right and down, or off the page. Mono's dllmap (in the
 * configuration that stubs/setup.sh writes) sends GdipDrawString here: text drawn on a PostScript
 * page in that unit gets its layout box converted to points, and all other text goes to libgdiplus
 * unchanged. */
#include <dlfcn.h>

/* The two cairo calls used, declared here so that only the cairo library libgdiplus uses is needed. */
typedef struct _cairo cairo_t;
extern void *cairo_get_target(cairo_t *ct);
extern int cairo_surface_get_type(void *surface);
#define CAIRO_SURFACE_TYPE_PS 2

typedef struct { float x, y, width, height; } RectF;
typedef int (*draw_string_fn)(void *, const void *, int, void *, const RectF *, void *, void *);
typedef int (*page_unit_fn)(void *, int *);

#define UNIT_DISPLAY 1

static void *gdiplus(const char *name)
{
    static void *lib;
    if (!lib) lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
    return lib ? dlsym(lib, name) : 0;
}

/* libgdiplus's graphics record begins with its back end (an int) and its cairo context. */
static int is_postscript_page(void *graphics)
{
    cairo_t *ct = ((cairo_t **)graphics)[1];
    return ct && cairo_surface_get_type(cairo_get_target(ct)) == CAIRO_SURFACE_TYPE_PS;
}

int GdipDrawString(void *graphics, const void *text, int length, void *font, const RectF *layout, void *format, void *brush)
{
    RectF box = *layout;
    int unit = 0;
    if (graphics && is_postscript_page(graphics) && ((page_unit_fn)gdiplus("GdipGetPageUnit"))(graphics, &unit) == 0 && unit == UNIT_DISPLAY) {
        box.x *= 0.72f; box.y *= 0.72f; box.width *= 0.72f; box.height *= 0.72f;
    }
    return ((draw_string_fn)gdiplus("GdipDrawString"))(graphics, text, length, font, &box, format, brush);
}
