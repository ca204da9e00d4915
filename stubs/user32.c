/* Stand-in for Windows' user32.dll under Mono: DestroyIcon, the one call ColFold makes.
 * The icons from the shell32.c stand-in are libgdiplus bitmaps, so destroying one disposes it. */
int GdipDisposeImage(void *image);

int DestroyIcon(void *icon)
{
    return GdipDisposeImage(icon) == 0;
}
