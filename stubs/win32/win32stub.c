/*
 * Stand-in for the Win32 clipboard and GDI calls xlsupp.exe makes (user32 OpenClipboard,
 * IsClipboardFormatAvailable, GetClipboardData, CloseClipboard, GetActiveWindow; gdi32
 * CopyEnhMetaFile, DeleteEnhMetaFile; gdiplus GdipEmfToWmfBits); not the real Windows API.
 * Built as libwin32stub.so beside xlsupp.exe; xlsupp.exe.config maps user32/gdi32/gdiplus.dll to it
 * for xlsupp's own P/Invokes only (System.Drawing keeps Mono's own map of gdiplus.dll to libgdiplus).
 *
 * The stand-in clipboard is a folder: $WIN32_CLIPBOARD, or $HOME/.win32-clipboard when unset.
 * A format is on the clipboard when its file is in the folder:
 *   CF_ENHMETAFILE (14)   CF_ENHMETAFILE.emf   an enhanced metafile, as a .emf file holds it
 * Put a picture on the clipboard:  mkdir -p ~/.win32-clipboard && cp drawing.emf ~/.win32-clipboard/CF_ENHMETAFILE.emf
 * Empty the clipboard:             rm -f ~/.win32-clipboard/CF_ENHMETAFILE.emf
 * (Bitmaps for xlsupp /SAP, CF_BITMAP.bmp in the same folder, are read by Clipboard.vb beside this.)
 *
 * Handles. xlsupp gives the clipboard's HENHMETAFILE to System.Drawing (New Metafile(hEmf, True)),
 * and libgdiplus takes an HENHMETAFILE to be one of its own GpMetafile pointers (it clones it, and
 * Metafile.GetHenhmetafile returns the clone). So GetClipboardData loads the EMF file through
 * libgdiplus (dlopen, GdipCreateMetafileFromFile) and hands out that GpMetafile pointer; a copy in
 * memory (CopyEnhMetaFile with no file name) hands out a clone of it (GdipCloneImage). The library
 * keeps the EMF bytes of every handle it hands out; GdipEmfToWmfBits given a handle it did not hand
 * out (libgdiplus' clone) uses the live handle whose libgdiplus header matches, else the newest.
 * When libgdiplus cannot load the file, the handle is a zeroed block libgdiplus rejects cleanly.
 *
 * GdipEmfToWmfBits converts the EMF records to a Windows metafile: an optional placeable header
 * (flag 2; key 0x9AC6CDD7, bounding box = the EMF's rclFrame converted to reference-device pixels
 * with szlDevice/szlMillimeters, Inch = that device's pixels per inch, checksum), the METAHEADER,
 * SETMAPMODE(mapMode) + SETWINDOWORG/SETWINDOWEXT (the same frame, in logical units), then pens,
 * brushes, selects, deletes, MOVETO/LINETO, polylines, polygons, rectangles, ellipses, text
 * colour/background mode and text (TEXTOUT, Latin-1), and the end record.
 * EMF logical units are taken as device pixels (MM_TEXT); other EMF records are left out.
 */
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define CF_ENHMETAFILE 14

typedef struct EmfHandle {
    void *h;               /* the handle given out: a libgdiplus GpMetafile* or a zeroed block */
    int fromGdip;
    unsigned char *data;   /* the EMF bytes */
    size_t len;
    unsigned char hdr[512];/* libgdiplus' MetafileHeader of the handle, for matching clones */
    struct EmfHandle *next;
} EmfHandle;

static EmfHandle *handles;
static int clipOpen;

/* ---- libgdiplus, loaded on first use ---- */

typedef struct { uint32_t GdiplusVersion; void *DebugEventCallback; int SuppressBackgroundThread; int SuppressExternalCodecs; } GdipStartupInput;
static void *gdip;
static int (*pGdiplusStartup)(uintptr_t *, const GdipStartupInput *, void *);
static int (*pCreateFromFile)(const uint16_t *, void **);
static int (*pDisposeImage)(void *);
static int (*pCloneImage)(void *, void **);
static int (*pGetHeader)(void *, void *);

static int GdipLoad(void)
{
    if (gdip) return 1;
    gdip = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    if (!gdip) gdip = dlopen("libgdiplus.so", RTLD_NOW | RTLD_GLOBAL);
    if (!gdip) return 0;
    pGdiplusStartup = (int (*)(uintptr_t *, const GdipStartupInput *, void *))dlsym(gdip, "GdiplusStartup");
    pCreateFromFile = (int (*)(const uint16_t *, void **))dlsym(gdip, "GdipCreateMetafileFromFile");
    pDisposeImage = (int (*)(void *))dlsym(gdip, "GdipDisposeImage");
    pCloneImage = (int (*)(void *, void **))dlsym(gdip, "GdipCloneImage");
    pGetHeader = (int (*)(void *, void *))dlsym(gdip, "GdipGetMetafileHeaderFromMetafile");
    int *initialized = (int *)dlsym(gdip, "gdiplusInitialized");
    if (!pGdiplusStartup || !pCreateFromFile || !pDisposeImage) { gdip = NULL; return 0; }
    if (!initialized || !*initialized) {
        GdipStartupInput in = { 1, NULL, 0, 0 };
        uintptr_t token;
        pGdiplusStartup(&token, &in, NULL);
    }
    return 1;
}

/* ---- helpers ---- */

static void ClipPath(char *buf, size_t size, const char *name)
{
    const char *dir = getenv("WIN32_CLIPBOARD");
    if (dir && *dir) snprintf(buf, size, "%s/%s", dir, name);
    else snprintf(buf, size, "%s/.win32-clipboard/%s", getenv("HOME") ? getenv("HOME") : ".", name);
}

static unsigned char *ReadAll(const char *path, size_t *len)
{
    *len = 0;
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *p = n > 0 ? malloc((size_t)n) : NULL;
    if (p && fread(p, 1, (size_t)n, f) != (size_t)n) { free(p); p = NULL; }
    fclose(f);
    *len = (size_t)n;
    return p;
}

static uint32_t U32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | (uint32_t)p[3] << 24; }
static int32_t I32(const unsigned char *p) { return (int32_t)U32(p); }
static int16_t I16(const unsigned char *p) { return (int16_t)(p[0] | p[1] << 8); }

static int IsEmf(const unsigned char *d, size_t len)
{
    return d && len >= 88 && U32(d) == 1 && U32(d + 40) == 0x464D4520;
}

/* Makes a handle for EMF bytes; path names a file holding them, for libgdiplus to load, or
 * else src is the handle they were copied from, whose libgdiplus metafile is cloned. */
static void *NewHandle(unsigned char *data, size_t len, const char *path, const EmfHandle *src)
{
    EmfHandle *e = calloc(1, sizeof *e);
    e->data = data;
    e->len = len;
    if (!path && src && src->fromGdip && pCloneImage) {
        void *m = NULL;
        if (pCloneImage(src->h, &m) == 0 && m) {
            e->h = m;
            e->fromGdip = 1;
            memcpy(e->hdr, src->hdr, sizeof e->hdr);
        }
    } else if (path && GdipLoad()) {
        uint16_t wpath[4096];
        size_t i;
        for (i = 0; path[i] && i < 4095; i++) wpath[i] = (unsigned char)path[i];
        wpath[i] = 0;
        void *m = NULL;
        if (pCreateFromFile(wpath, &m) == 0 && m) {
            e->h = m;
            e->fromGdip = 1;
            if (pGetHeader) pGetHeader(m, e->hdr);
        }
    }
    if (!e->h) e->h = calloc(1, 256);
    e->next = handles;
    handles = e;
    return e->h;
}

static EmfHandle *FindHandle(void *h)
{
    for (EmfHandle *e = handles; e; e = e->next)
        if (e->h == h) return e;
    return NULL;
}

/* ---- user32 ---- */

void *GetActiveWindow(void) { return NULL; }

int OpenClipboard(void *hwnd)
{
    (void)hwnd;
    if (clipOpen) return 0;
    clipOpen = 1;
    return 1;
}

int CloseClipboard(void)
{
    int was = clipOpen;
    clipOpen = 0;
    return was;
}

int IsClipboardFormatAvailable(uint32_t format)
{
    char path[4096];
    if (format != CF_ENHMETAFILE) return 0;
    ClipPath(path, sizeof path, "CF_ENHMETAFILE.emf");
    FILE *f = fopen(path, "rb");
    if (!f) return 0;
    fclose(f);
    return 1;
}

void *GetClipboardData(uint32_t format)
{
    char path[4096];
    size_t len;
    if (!clipOpen || format != CF_ENHMETAFILE) return NULL;
    ClipPath(path, sizeof path, "CF_ENHMETAFILE.emf");
    unsigned char *data = ReadAll(path, &len);
    if (!IsEmf(data, len)) { free(data); return NULL; }
    return NewHandle(data, len, path, NULL);
}

/* ---- gdi32 ---- */

void *CopyEnhMetaFile(void *hemf, const char *file)
{
    EmfHandle *src = FindHandle(hemf);
    if (!src) return NULL;
    unsigned char *copy = malloc(src->len);
    memcpy(copy, src->data, src->len);
    if (!file) return NewHandle(copy, src->len, NULL, src);
    char path[4096];
    snprintf(path, sizeof path, "%s", file);
    for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
    FILE *f = fopen(path, "wb");
    if (!f) { free(copy); return NULL; }
    size_t n = fwrite(copy, 1, src->len, f);
    if (fclose(f) != 0 || n != src->len) { free(copy); return NULL; }
    return NewHandle(copy, src->len, path, NULL);
}

int DeleteEnhMetaFile(void *hemf)
{
    for (EmfHandle **pp = &handles; *pp; pp = &(*pp)->next) {
        EmfHandle *e = *pp;
        if (e->h != hemf) continue;
        *pp = e->next;
        if (e->fromGdip) pDisposeImage(e->h);
        else free(e->h);
        free(e->data);
        free(e);
        return 1;
    }
    return 0;
}

/* ---- gdiplus: EMF to WMF ---- */

typedef struct { unsigned char *p; size_t len, cap; uint32_t maxRec; } Buf;

static void Put(Buf *b, const void *src, size_t n)
{
    if (b->len + n > b->cap) {
        b->cap = (b->len + n) * 2 + 256;
        b->p = realloc(b->p, b->cap);
    }
    memcpy(b->p + b->len, src, n);
    b->len += n;
}
static void W16(Buf *b, int v) { unsigned char c[2] = { (unsigned char)v, (unsigned char)(v >> 8) }; Put(b, c, 2); }
static void W32(Buf *b, uint32_t v) { W16(b, (int)(v & 0xFFFF)); W16(b, (int)(v >> 16)); }
static int Clamp16(long v) { return v < -32768 ? -32768 : v > 32767 ? 32767 : (int)v; }

/* Writes a WMF record: size in words, function, then nParams 16-bit words. */
static void Rec(Buf *b, int func, int nParams, const int *params)
{
    uint32_t size = 3 + (uint32_t)nParams;
    if (size > b->maxRec) b->maxRec = size;
    W32(b, size);
    W16(b, func);
    for (int i = 0; i < nParams; i++) W16(b, params[i]);
}

#define MAXOBJ 256
typedef struct { int used[MAXOBJ]; int map[MAXOBJ]; int stock[16]; int count; } ObjTable;

static int NewSlot(ObjTable *t)
{
    for (int i = 0; i < MAXOBJ; i++)
        if (!t->used[i]) { t->used[i] = 1; if (i + 1 > t->count) t->count = i + 1; return i; }
    return MAXOBJ - 1;
}

static void PenRec(Buf *b, int style, int width, uint32_t color)
{
    int p[5] = { style, Clamp16(width), 0, (int)(color & 0xFFFF), (int)(color >> 16) };
    Rec(b, 0x02FA, 5, p);
}

static void BrushRec(Buf *b, int style, uint32_t color, int hatch)
{
    int p[4] = { style, (int)(color & 0xFFFF), (int)(color >> 16), hatch };
    Rec(b, 0x02FC, 4, p);
}

/* Selects a stock object (EMF index 0x80000000 | n): made once as a WMF object, then kept. */
static void SelectStock(Buf *b, ObjTable *t, int n)
{
    if (n < 0 || n > 15) return;
    if (!t->stock[n]) {
        if (n <= 5) {
            static const uint32_t colors[] = { 0xFFFFFF, 0xC0C0C0, 0x808080, 0x404040, 0x000000, 0 };
            BrushRec(b, n == 5 ? 1 : 0, colors[n], 0);
        } else if (n <= 8) {
            PenRec(b, n == 8 ? 5 : 0, 0, n == 6 ? 0xFFFFFF : 0);
        } else return;   /* fonts and palettes: left out */
        t->stock[n] = NewSlot(t) + 1;
    }
    int p[1] = { t->stock[n] - 1 };
    Rec(b, 0x012D, 1, p);
}

/* Writes a polyline/polygon from n points of 16 or 32 bits at pts. */
static void PolyRec(Buf *b, int func, const unsigned char *pts, uint32_t n, int is16)
{
    int *p = malloc(sizeof(int) * (1 + 2 * (size_t)n));
    p[0] = (int)n;
    for (uint32_t i = 0; i < n; i++) {
        p[1 + 2 * i] = is16 ? I16(pts + 4 * i) : Clamp16(I32(pts + 8 * i));
        p[2 + 2 * i] = is16 ? I16(pts + 4 * i + 2) : Clamp16(I32(pts + 8 * i + 4));
    }
    Rec(b, func, 1 + 2 * (int)n, p);
    free(p);
}

static void Convert(const unsigned char *d, size_t len, int mapMode, int flags, Buf *out)
{
    Buf b = { 0 };
    ObjTable t;
    memset(&t, 0, sizeof t);
    /* Frame (0.01 mm) and the reference device's pixels per 0.01 mm, from the EMF header. */
    int32_t fl = I32(d + 24), ft = I32(d + 28), fr = I32(d + 32), fb = I32(d + 36);
    int32_t devW = I32(d + 72), devH = I32(d + 76), mmW = I32(d + 80), mmH = I32(d + 84);
    double sx = mmW > 0 ? (double)devW / (mmW * 100.0) : 96.0 / 2540.0;
    double sy = mmH > 0 ? (double)devH / (mmH * 100.0) : 96.0 / 2540.0;
    long wl = (long)(fl * sx + (fl < 0 ? -0.5 : 0.5)), wt = (long)(ft * sy + (ft < 0 ? -0.5 : 0.5));
    long wr = (long)(fr * sx + (fr < 0 ? -0.5 : 0.5)), wb = (long)(fb * sy + (fb < 0 ? -0.5 : 0.5));
    int p[16];

    p[0] = mapMode; Rec(&b, 0x0103, 1, p);                                            /* SETMAPMODE */
    p[0] = Clamp16(wt); p[1] = Clamp16(wl); Rec(&b, 0x020B, 2, p);                    /* SETWINDOWORG y,x */
    p[0] = Clamp16(wb - wt); p[1] = Clamp16(wr - wl); Rec(&b, 0x020C, 2, p);          /* SETWINDOWEXT y,x */

    size_t off = U32(d + 4);
    while (off + 8 <= len) {
        const unsigned char *r = d + off;
        uint32_t type = U32(r), size = U32(r + 4);
        if (size < 8 || off + size > len) break;
        switch (type) {
        case 27: /* EMR_MOVETOEX */
            p[0] = Clamp16(I32(r + 12)); p[1] = Clamp16(I32(r + 8)); Rec(&b, 0x0214, 2, p); break;
        case 54: /* EMR_LINETO */
            p[0] = Clamp16(I32(r + 12)); p[1] = Clamp16(I32(r + 8)); Rec(&b, 0x0213, 2, p); break;
        case 43: /* EMR_RECTANGLE */
        case 42: /* EMR_ELLIPSE */
            p[0] = Clamp16(I32(r + 20)); p[1] = Clamp16(I32(r + 16));
            p[2] = Clamp16(I32(r + 12)); p[3] = Clamp16(I32(r + 8));
            Rec(&b, type == 43 ? 0x041B : 0x0418, 4, p); break;
        case 87: /* EMR_POLYLINE16 */
        case 86: /* EMR_POLYGON16 */
            if (size >= 28 + 4 * U32(r + 24)) PolyRec(&b, type == 87 ? 0x0325 : 0x0324, r + 28, U32(r + 24), 1);
            break;
        case 4: /* EMR_POLYLINE */
        case 3: /* EMR_POLYGON */
            if (size >= 28 + 8 * U32(r + 24)) PolyRec(&b, type == 4 ? 0x0325 : 0x0324, r + 28, U32(r + 24), 0);
            break;
        case 90: /* EMR_POLYPOLYLINE16: one POLYLINE per part */
        case 91: /* EMR_POLYPOLYGON16: one POLYGON per part */
        {
            uint32_t nPolys = U32(r + 24), total = U32(r + 28);
            if (size < 32 + 4 * (size_t)nPolys + 4 * (size_t)total) break;
            const unsigned char *pts = r + 32 + 4 * nPolys;
            for (uint32_t i = 0; i < nPolys; i++) {
                uint32_t n = U32(r + 32 + 4 * i);
                PolyRec(&b, type == 90 ? 0x0325 : 0x0324, pts, n, 1);
                pts += 4 * n;
            }
            break;
        }
        case 38: /* EMR_CREATEPEN: ihPen, style, width.x, width.y, color */
        {
            uint32_t ih = U32(r + 8);
            PenRec(&b, (int)(U32(r + 12) & 0xFFFF), I32(r + 16), U32(r + 24));
            if (ih < MAXOBJ) t.map[ih] = NewSlot(&t) + 1;
            break;
        }
        case 39: /* EMR_CREATEBRUSHINDIRECT: ihBrush, style, color, hatch */
        {
            uint32_t ih = U32(r + 8);
            BrushRec(&b, (int)U32(r + 12), U32(r + 16), (int)U32(r + 20));
            if (ih < MAXOBJ) t.map[ih] = NewSlot(&t) + 1;
            break;
        }
        case 37: /* EMR_SELECTOBJECT */
        {
            uint32_t ih = U32(r + 8);
            if (ih & 0x80000000u) SelectStock(&b, &t, (int)(ih & 0x7FFFFFFF));
            else if (ih < MAXOBJ && t.map[ih]) { p[0] = t.map[ih] - 1; Rec(&b, 0x012D, 1, p); }
            break;
        }
        case 40: /* EMR_DELETEOBJECT */
        {
            uint32_t ih = U32(r + 8);
            if (ih < MAXOBJ && t.map[ih]) {
                p[0] = t.map[ih] - 1;
                Rec(&b, 0x01F0, 1, p);
                t.used[t.map[ih] - 1] = 0;
                t.map[ih] = 0;
            }
            break;
        }
        case 24: /* EMR_SETTEXTCOLOR */
            p[0] = (int)(U32(r + 8) & 0xFFFF); p[1] = (int)(U32(r + 8) >> 16); Rec(&b, 0x0209, 2, p); break;
        case 18: /* EMR_SETBKMODE */
            p[0] = (int)U32(r + 8); Rec(&b, 0x0102, 1, p); break;
        case 84: /* EMR_EXTTEXTOUTW: EMRTEXT at 36: ref.x, ref.y, nChars, offString */
        {
            if (size < 76) break;
            uint32_t n = U32(r + 44), so = U32(r + 48);
            if (so + 2 * (size_t)n > size || n > 4096) break;
            int *tp = malloc(sizeof(int) * (3 + (n + 1) / 2));
            tp[0] = (int)n;
            for (uint32_t i = 0; i < (n + 1) / 2; i++) {
                int c[2] = { 0, 0 };
                for (int k = 0; k < 2; k++) {
                    if (2 * i + k >= n) break;
                    int ch = r[so + 2 * (2 * i + k)] | r[so + 2 * (2 * i + k) + 1] << 8;
                    c[k] = ch < 256 ? ch : '?';
                }
                tp[1 + i] = c[0] | c[1] << 8;
            }
            tp[1 + (n + 1) / 2] = Clamp16(I32(r + 40));
            tp[2 + (n + 1) / 2] = Clamp16(I32(r + 36));
            Rec(&b, 0x0521, 3 + (int)(n + 1) / 2, tp);
            free(tp);
            break;
        }
        default:
            break;
        }
        if (type == 14) break; /* EMR_EOF */
        off += size;
    }
    Rec(&b, 0x0000, 0, p); /* end of file */

    out->len = 0;
    if (flags & 2) {
        /* Placeable header: the frame in reference-device pixels (as the window above), Inch = the
           device's pixels per inch, then the checksum of the first ten words. */
        int bb[4] = { Clamp16(wl), Clamp16(wt), Clamp16(wr), Clamp16(wb) };
        int inch = (int)(sx * 2540.0 + 0.5);
        size_t start = out->len;
        W32(out, 0x9AC6CDD7u);
        W16(out, 0);
        for (int i = 0; i < 4; i++) W16(out, bb[i]);
        W16(out, inch > 0 ? inch : 96);
        W32(out, 0);
        int sum = 0;
        for (int i = 0; i < 10; i++) sum ^= out->p[start + 2 * i] | out->p[start + 2 * i + 1] << 8;
        W16(out, sum);
    }
    uint32_t words = 9 + (uint32_t)(b.len / 2);
    W16(out, 1);            /* memory metafile */
    W16(out, 9);            /* header size in words */
    W16(out, 0x0300);       /* version */
    W32(out, words);
    W16(out, t.count);      /* number of objects */
    W32(out, b.maxRec);
    W16(out, 0);
    Put(out, b.p, b.len);
    free(b.p);
}

uint32_t GdipEmfToWmfBits(void *hemf, uint32_t cbData16, unsigned char *pData16, int iMapMode, int eFlags)
{
    EmfHandle *e = FindHandle(hemf);
    if (!e && hemf && handles) {
        /* A libgdiplus clone of one of ours: match it by its header, else take the newest handle. */
        unsigned char hdr[512];
        memset(hdr, 0, sizeof hdr);
        if (gdip && pGetHeader && pGetHeader(hemf, hdr) == 0)
            for (EmfHandle *c = handles; c && !e; c = c->next)
                if (c->fromGdip && memcmp(c->hdr, hdr, 140) == 0) e = c;
        if (!e) e = handles;
    }
    if (!e || !IsEmf(e->data, e->len)) return 0;
    Buf out = { 0 };
    Convert(e->data, e->len, iMapMode, eFlags, &out);
    uint32_t size = (uint32_t)out.len;
    if (pData16) {
        if (cbData16 < size) size = 0;
        else memcpy(pData16, out.p, out.len);
    }
    free(out.p);
    return size;
}
