/* Stand-in fix for Mono's libgdiplus 6.1, whose GdipDrawString places text at the raw device
   coordinates (pixels, or points on a printer) whatever the Graphics' page unit is. The layout
   rectangle is converted from the page unit to those coordinates, then drawn as before. */
#include <dlfcn.h>

typedef struct { float X, Y, Width, Height; } RectF;
typedef int (*DrawString)(void *, const void *, int, void *, const RectF *, void *, void *);
typedef int (*GetUnit)(void *, int *);
typedef int (*SetUnit)(void *, int);
typedef int (*GetFloat)(void *, float *);
typedef int (*FontHeight)(void *, void *, float *);

enum { UnitDisplay = 1, UnitPixel = 2, UnitPoint = 3, UnitInch = 4, UnitDocument = 5, UnitMillimeter = 6 };

int GdipDrawString(void *g, const void *text, int length, void *font, const RectF *rect, void *format, void *brush)
{
    void *lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
    DrawString draw = (DrawString)dlsym(lib, "GdipDrawString");
    SetUnit setUnit = (SetUnit)dlsym(lib, "GdipSetPageUnit");
    FontHeight fontHeight = (FontHeight)dlsym(lib, "GdipGetFontHeight");
    int unit = UnitPixel;
    float unitsPerInch, dpi = 96, scale = 1, displayHeight = 0, pixelHeight = 0;
    ((GetUnit)dlsym(lib, "GdipGetPageUnit"))(g, &unit);
    switch (unit) {
    case UnitPoint: unitsPerInch = 72; break;
    case UnitInch: unitsPerInch = 1; break;
    case UnitDocument: unitsPerInch = 300; break;
    case UnitMillimeter: unitsPerInch = 25.4f; break;
    default: return draw(g, text, length, font, rect, format, brush);
    }
    ((GetFloat)dlsym(lib, "GdipGetDpiX"))(g, &dpi);
    ((GetFloat)dlsym(lib, "GdipGetPageScale"))(g, &scale);
    /* A printer's display unit is 1/100 inch, not a pixel, and its device coordinates are points. */
    setUnit(g, UnitDisplay);
    fontHeight(font, g, &displayHeight);
    setUnit(g, UnitPixel);
    fontHeight(font, g, &pixelHeight);
    setUnit(g, unit);
    float factor = scale * (displayHeight - pixelHeight > 0.01f || pixelHeight - displayHeight > 0.01f ? 72 : dpi) / unitsPerInch;
    RectF device = { rect->X * factor, rect->Y * factor, rect->Width * factor, rect->Height * factor };
    return draw(g, text, length, font, &device, format, brush);
}
