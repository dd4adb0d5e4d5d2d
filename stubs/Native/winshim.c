/* Stand-in for the Windows DLLs the add-in calls through Declare statements, for Mono on Linux x86_64
   (mapped by InFocus3.dll.config): Shell32.dll DragAcceptFiles, DragQueryFile, DragFinish and
   SHGetFileInfo; User32.dll DestroyIcon; msvcrt.dll _controlfp.
   Mono marshals Ansi and Auto strings as UTF-8 on Linux, so strings here are char*. An HICON under
   Mono's System.Drawing on Linux is a libgdiplus image: Icon.FromHandle hands it to
   GdipCreateBitmapFromHICON. */
#include <ctype.h>
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

/* ---- Shell32.dll: drag and drop ---- */

/* Windows marks the window so that Explorer drops send it WM_DROPFILES; nothing sends those here. */
void DragAcceptFiles(void *hwnd, int accept) { (void)hwnd; (void)accept; }

/* hDrop is a DROPFILES block: header (offset of the list, point, fNC, fWide), then the file names,
   each NUL-terminated, ending with an empty one. Only narrow (UTF-8) lists are read. */
typedef struct { uint32_t pFiles; int32_t x, y; int32_t fNC, fWide; } DROPFILES;

unsigned int DragQueryFile(void *hDrop, unsigned int iFile, char *buf, unsigned int size)
{
    DROPFILES *df = hDrop;
    const char *p;
    unsigned int n = 0, len;
    if (!df || df->fWide) return 0;
    for (p = (const char *)df + df->pFiles; *p; p += strlen(p) + 1, n++) {
        if (n != iFile) continue;
        len = strlen(p);
        if (!buf) return len;
        if (size == 0) return 0;
        if (len > size - 1) len = size - 1;
        memcpy(buf, p, len);
        buf[len] = 0;
        return len;
    }
    return iFile == 0xFFFFFFFFu ? n : 0;
}

void DragFinish(void *hDrop) { free(hDrop); }

/* ---- Shell32.dll: SHGetFileInfo (as Mono lays out SHFILEINFO with UTF-8 strings) ---- */

typedef struct { void *hIcon; int iIcon; int dwAttributes; char szDisplayName[260]; char szTypeName[80]; } SHFILEINFO;

#define SHGFI_ICON 0x100
#define SHGFI_TYPENAME 0x400
#define SHGFI_SMALLICON 0x1
#define SHGFI_USEFILEATTRIBUTES 0x10
#define FILE_ATTRIBUTE_DIRECTORY 0x10

typedef struct { uint32_t version; void *callback; int suppressThread, suppressCodecs; } GdiplusStartupInput;
static void *gdip(const char *name)
{
    static void *lib;
    if (!lib) lib = dlopen("libgdiplus.so.0", RTLD_NOW);
    return lib ? dlsym(lib, name) : NULL;
}

/* A blank (transparent) square icon of the given size, made by libgdiplus. */
static void *blank_icon(int size)
{
    int (*fromScan0)(int, int, int, int, void *, void **) = gdip("GdipCreateBitmapFromScan0");
    int (*toHicon)(void *, void **) = gdip("GdipCreateHICONFromBitmap");
    int (*dispose)(void *) = gdip("GdipDisposeImage");
    int (*startup)(uintptr_t *, const GdiplusStartupInput *, void *) = gdip("GdiplusStartup");
    void *bmp = NULL, *icon = NULL;
    if (!fromScan0 || !toHicon || !dispose || !startup) return NULL;
    int st = fromScan0(size, size, 0, 0x26200A /* PixelFormat32bppARGB */, NULL, &bmp);
    if (st == 18 /* GdiplusNotInitialized: System.Drawing not started yet */) {
        GdiplusStartupInput in = { 1, NULL, 0, 0 };
        uintptr_t token;
        startup(&token, &in, NULL);
        st = fromScan0(size, size, 0, 0x26200A, NULL, &bmp);
    }
    if (st != 0) return NULL;
    if (toHicon(bmp, &icon) != 0) icon = NULL;
    dispose(bmp);
    return icon;
}

int SHGetFileInfo(const char *pszPath, int dwFileAttributes, SHFILEINFO *psfi, int cbFileInfo, int uFlags)
{
    struct stat st;
    int isDir;
    const char *name, *ext;
    if (!pszPath || !psfi || cbFileInfo < (int)sizeof(SHFILEINFO)) return 0;
    if (uFlags & SHGFI_USEFILEATTRIBUTES)
        isDir = (dwFileAttributes & FILE_ATTRIBUTE_DIRECTORY) != 0;
    else if (stat(pszPath, &st) == 0)
        isDir = S_ISDIR(st.st_mode);
    else
        return 0;

    if (uFlags & SHGFI_TYPENAME) {
        name = strrchr(pszPath, '/');
        name = name ? name + 1 : pszPath;
        ext = strrchr(name, '.');
        if (isDir)
            snprintf(psfi->szTypeName, sizeof psfi->szTypeName, "Folder");
        else if (ext && ext[1]) {
            size_t i, n = strlen(ext + 1);
            snprintf(psfi->szTypeName, sizeof psfi->szTypeName, "%s File", ext + 1);
            for (i = 0; i < n && psfi->szTypeName[i]; i++)
                psfi->szTypeName[i] = (char)toupper((unsigned char)psfi->szTypeName[i]);
        } else
            snprintf(psfi->szTypeName, sizeof psfi->szTypeName, "File");
    }
    if (uFlags & SHGFI_ICON) {
        psfi->hIcon = blank_icon((uFlags & SHGFI_SMALLICON) ? 16 : 32);
        if (!psfi->hIcon) return 0;
        /* All files share one blank icon and all folders another, so two indexes. */
        psfi->iIcon = isDir ? 1 : 0;
    }
    return 1;
}

/* ---- User32.dll ---- */

int DestroyIcon(void *hIcon)
{
    int (*dispose)(void *) = gdip("GdipDisposeImage");
    return hIcon && dispose && dispose(hIcon) == 0;
}

/* ---- msvcrt.dll: _controlfp on the SSE (MXCSR) and x87 control words ---- */

/* _controlfp exception-mask bits, in x87 order (invalid, denormal, zero-divide, overflow, underflow,
   inexact); MXCSR has the same order from bit 7. */
static const unsigned int em_bits[6] = { 0x10, 0x80000, 0x08, 0x04, 0x02, 0x01 };

unsigned int _controlfp(unsigned int newval, unsigned int mask)
{
    unsigned int mxcsr, cw = 0, i;
    unsigned short x87;
    __asm__ volatile ("stmxcsr %0" : "=m"(mxcsr));
    __asm__ volatile ("fnstcw %0" : "=m"(x87));

    /* current state in _controlfp encoding */
    for (i = 0; i < 6; i++)
        if (mxcsr & (0x80u << i)) cw |= em_bits[i];
    cw |= ((mxcsr >> 13) & 3) << 8;                                  /* _MCW_RC */
    cw |= (unsigned int[]){ 0x20000, 0, 0x10000, 0 }[(x87 >> 8) & 3]; /* _MCW_PC: 24, -, 53, 64 bit */
    if (mxcsr & 0x8000) cw |= 0x01000000;                            /* _DN_FLUSH */

    mask &= 0x8001F | 0x300 | 0x30000 | 0x03000000;
    cw = (cw & ~mask) | (newval & mask);

    for (i = 0; i < 6; i++) {
        unsigned int on = (cw & em_bits[i]) != 0;
        mxcsr = (mxcsr & ~(0x80u << i)) | (on << (7 + i));
        x87 = (unsigned short)((x87 & ~(1u << i)) | (on << i));
    }
    mxcsr = (mxcsr & ~0x6000u) | (((cw >> 8) & 3) << 13);
    x87 = (unsigned short)((x87 & ~0xC00u) | (((cw >> 8) & 3) << 10));
    x87 = (unsigned short)((x87 & ~0x300u) | ((cw & 0x20000) ? 0 : (cw & 0x10000) ? 0x200 : 0x300));
    mxcsr = (cw & 0x01000000) ? (mxcsr | 0x8040) : (mxcsr & ~0x8040u); /* flush-to-zero and DAZ */

    __asm__ volatile ("ldmxcsr %0" : : "m"(mxcsr));
    __asm__ volatile ("fldcw %0" : : "m"(x87));
    /* Like msvcrt, return the control word as it is now. */
    return cw;
}
