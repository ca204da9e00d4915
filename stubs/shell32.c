/* Stand-in for Windows' shell32.dll under Mono: ExtractIconEx, the one call ColFold makes.
 * It reads icons from an .ico file or from an icon library in NE form (classic .icl) or PE
 * form (.dll, .icl), and hands each one back as a libgdiplus bitmap, which is what an HICON
 * is to Mono's System.Drawing. DestroyIcon in user32.c frees it. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipBitmapSetPixel(void *bitmap, int x, int y, unsigned int argb);

#define RT_ICON 3
#define RT_GROUP_ICON 14

static unsigned char *file;
static long fileSize;

/* n bytes at off, or NULL where they lie outside the file */
static const unsigned char *at(long off, long n)
{
    return (off < 0 || n < 0 || off + n > fileSize) ? NULL : file + off;
}

static unsigned int u16(long off)
{
    const unsigned char *p = at(off, 2);
    return p ? p[0] | p[1] << 8 : 0;
}

static unsigned int u32(long off)
{
    const unsigned char *p = at(off, 4);
    return p ? p[0] | p[1] << 8 | p[2] << 16 | (unsigned int)p[3] << 24 : 0;
}

typedef struct { long off, size; } Res;

/* NE: the resource table lists types, each with its resources; ids have the high bit set. */
static long neHeader;

static Res neFind(int type, int nth, int id)
{
    Res none = {0, 0};
    long table = neHeader + u16(neHeader + 0x24);
    int shift = u16(table);
    long t = table + 2;
    while (u16(t) != 0 && at(t, 8)) {
        int count = u16(t + 2);
        if (u16(t) == (0x8000u | type)) {
            for (int i = 0; i < count; i++) {
                long r = t + 8 + 12L * i;
                if (i == nth || (nth < 0 && u16(r + 6) == (0x8000u | id))) {
                    Res found = {(long)u16(r) << shift, (long)u16(r + 2) << shift};
                    return found;
                }
            }
        }
        t += 8 + 12L * count;
    }
    return none;
}

/* PE: a three-level directory of type, name and language, read from the resource section. */
static long peSections, peSectionCount, peRoot;

static long peOffset(unsigned int rva)
{
    for (long s = peSections; s < peSections + 40 * peSectionCount; s += 40) {
        unsigned int va = u32(s + 12), size = u32(s + 8) > u32(s + 16) ? u32(s + 8) : u32(s + 16);
        if (rva >= va && rva < va + size)
            return u32(s + 20) + (rva - va);
    }
    return -1;
}

/* the entry of a directory that is its nth, or (nth < 0) the one with this id */
static long peEntry(long dir, int nth, int id)
{
    int count = u16(dir + 12) + u16(dir + 14);
    for (int i = 0; i < count; i++) {
        long e = dir + 16 + 8L * i;
        if (i == nth || (nth < 0 && u32(e) == (unsigned int)id))
            return u32(e + 4);
    }
    return -1;
}

static Res peFind(int type, int nth, int id)
{
    Res none = {0, 0};
    long e = peEntry(peRoot, -1, type);
    if (e < 0 || !(e & 0x80000000)) return none;
    e = peEntry(peRoot + (e & 0x7FFFFFFF), nth, id);
    if (e < 0 || !(e & 0x80000000)) return none;
    e = peEntry(peRoot + (e & 0x7FFFFFFF), 0, 0); /* its first language */
    if (e < 0 || (e & 0x80000000)) return none;
    Res found = {peOffset(u32(peRoot + e)), u32(peRoot + e + 4)};
    return found;
}

static Res (*find)(int type, int nth, int id);

/* A DIB with its AND mask, as an icon holds it, drawn into a new 32bpp ARGB bitmap. */
static void *bitmapOf(Res image)
{
    const unsigned char *p = at(image.off, image.size);
    if (!p || image.size < 40 || u32(image.off) != 40) return NULL;
    int w = (int)u32(image.off + 4), h = (int)u32(image.off + 8) / 2, bpp = u16(image.off + 14);
    int colours = bpp <= 8 ? (u32(image.off + 32) ? (int)u32(image.off + 32) : 1 << bpp) : 0;
    long stride = ((long)w * bpp + 31) / 32 * 4, maskStride = ((long)w + 31) / 32 * 4;
    long palette = image.off + 40, bits = palette + 4L * colours, mask = bits + stride * h;
    void *bitmap = NULL;
    if (w <= 0 || h <= 0 || !at(bits, (stride + maskStride) * h) || mask + maskStride * h > image.off + image.size)
        return NULL;
    if (GdipCreateBitmapFromScan0(w, h, 0, 0x26200A, NULL, &bitmap) != 0) return NULL;
    int hasAlpha = 0;
    for (long i = 0; bpp == 32 && i < (long)w * h; i++)
        hasAlpha |= file[bits + 4 * i + 3];
    for (int y = 0; y < h; y++) {
        long row = bits + stride * (h - 1 - y), maskRow = mask + maskStride * (h - 1 - y);
        for (int x = 0; x < w; x++) {
            const unsigned char *c;
            unsigned int alpha = 255;
            if (bpp >= 24) {
                c = file + row + (long)x * (bpp / 8);
                if (bpp == 32 && hasAlpha) alpha = c[3];
            } else {
                int bit = x * bpp;
                int index = (file[row + bit / 8] >> (8 - bpp - bit % 8)) & ((1 << bpp) - 1);
                c = at(palette + 4L * index, 4);
                if (!c) c = (const unsigned char *)"\0\0\0";
            }
            if (!hasAlpha && (file[maskRow + x / 8] & (0x80 >> (x % 8)))) alpha = 0;
            GdipBitmapSetPixel(bitmap, x, y, alpha << 24 | c[2] << 16 | c[1] << 8 | c[0]);
        }
    }
    return bitmap;
}

/* Of an icon's n images, the DIB nearest size x size; a group entry (14 bytes) names the
 * image by id, an .ico entry (16 bytes) by its offset in the file. */
static void *nearest(long entries, int n, int entrySize, int size)
{
    Res best = {0, 0};
    int bestDistance = 0, bestBpp = 0;
    for (int i = 0; i < n; i++) {
        long e = entries + (long)entrySize * i;
        Res image = {u32(e + 12), u32(e + 8)};
        if (entrySize == 14) image = find(RT_ICON, -1, u16(e + 12));
        const unsigned char *p = at(image.off, 4);
        if (!p || memcmp(p, "\x89PNG", 4) == 0) continue;
        int width = file[e] ? file[e] : 256, bpp = u16(e + 6);
        int distance = abs(width - size);
        if (!best.size || distance < bestDistance || (distance == bestDistance && bpp > bestBpp)) {
            best = image;
            bestDistance = distance;
            bestBpp = bpp;
        }
    }
    return best.size ? bitmapOf(best) : NULL;
}

int ExtractIconEx(const char *fileName, int index, void **large, void **small, unsigned int count)
{
    char *path = strdup(fileName);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    FILE *f = fopen(path, "rb");
    free(path);
    unsigned int made = 0;
    for (unsigned int i = 0; i < count; i++)
        large[i] = small[i] = NULL;
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    fileSize = ftell(f);
    rewind(f);
    file = fileSize > 0 ? malloc(fileSize) : NULL;
    if (!file || fread(file, 1, fileSize, f) != (size_t)fileSize) fileSize = 0;
    fclose(f);

    long header = u32(0x3C);
    int ico = fileSize >= 6 && u16(0) == 0 && u16(2) == 1;
    find = NULL;
    if (u16(0) == 0x5A4D && u16(header) == 0x454E) {
        neHeader = header;
        find = neFind;
    } else if (u16(0) == 0x5A4D && u32(header) == 0x4550) {
        long optional = header + 24;
        long directories = optional + (u16(optional) == 0x20B ? 112 : 96);
        peSectionCount = u16(header + 6);
        peSections = optional + u16(header + 20);
        peRoot = u32(directories + 16) ? peOffset(u32(directories + 16)) : -1;
        if (peRoot >= 0) find = peFind;
    }
    for (; made < count && (ico || find); made++) {
        long entries;
        int n, entrySize;
        if (ico) {
            if (index + made != 0) break;
            entries = 6, n = u16(4), entrySize = 16;
        } else {
            Res group = find(RT_GROUP_ICON, index + made, 0);
            if (!group.size) break;
            entries = group.off + 6, n = u16(group.off + 4), entrySize = 14;
        }
        large[made] = nearest(entries, n, entrySize, 32);
        small[made] = nearest(entries, n, entrySize, 16);
    }
    free(file);
    file = NULL;
    fileSize = 0;
    return made;
}
