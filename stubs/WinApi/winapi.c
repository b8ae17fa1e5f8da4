/* Stand-in for the Windows DLL functions the program calls (kernel32, user32, shell32, ole32,
 * mpr, gdi32), loaded by Mono through the <dllmap> lines of App.config / GarveDex.dll.config.
 * - GetDriveTypeA answers from the path: a drive root ("C:", "C:\") or an existing folder is a
 *   fixed disk (3), anything else has no root (1).
 * - SHBrowseForFolder is the shell's folder dialog: its answer is the folder that the
 *   environment variable SHELL_BROWSE_FOLDER names (none: the dialog is cancelled);
 *   SHGetPathFromIDList copies that path.
 * - SHGetFileInfo gives a blank icon (a GDI+ bitmap made through libgdiplus, which is what Mono's
 *   Icon.FromHandle reads here), 16x16 or 32x32.
 * - DestroyIcon frees such an icon (a GDI+ image).
 * - The WNet enumeration finds no network resources.
 * - The rest do nothing and report success. */
#include <string.h>
#include <stdlib.h>
#include <stdint.h>
#include <ctype.h>
#include <dlfcn.h>
#include <sys/stat.h>

/* kernel32 */
int GetDriveTypeA(const char *root)
{
    struct stat st;
    if (!root || !*root) return 1;
    if (isalpha((unsigned char)root[0]) && root[1] == ':' && (root[2] == 0 || ((root[2] == '\\' || root[2] == '/') && root[3] == 0)))
        return 3;
    return stat(root, &st) == 0 && S_ISDIR(st.st_mode) ? 3 : 1;
}

char *lstrcatA(char *s1, const char *s2) { return strcat(s1, s2); }

int SetProcessWorkingSetSize(void *process, int min, int max) { return 1; }

/* user32 */
int ShowWindow(int hwnd, int cmd) { return 1; }

/* shell32: the folder picker */
static char picked[260];

int SHBrowseForFolder(void *browseInfo)
{
    const char *dir = getenv("SHELL_BROWSE_FOLDER");
    if (!dir || !*dir) return 0;
    strncpy(picked, dir, sizeof picked - 1);
    return 1; /* the one item list there is: the folder in 'picked' */
}

int SHGetPathFromIDList(int pidl, char *path)
{
    if (pidl != 1 || !path) return 0;
    strcpy(path, picked);
    return 1;
}

/* shell32: file-type icons. Only hIcon, the first field of SHFILEINFO, is filled. */
#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1

intptr_t SHGetFileInfo(const void *path, int attributes, void *info, int infoSize, int flags)
{
    static int (*createBitmap)(int, int, int, int, void *, void **);
    static int (*createIcon)(void *, void **);
    static int (*disposeImage)(void *);
    void *bitmap = 0, *icon = 0;
    int size = (flags & SHGFI_SMALLICON) ? 16 : 32;
    if (!info || !(flags & SHGFI_ICON)) return 0;
    if (!createBitmap) {
        void *gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (!gdiplus) return 0;
        createBitmap = dlsym(gdiplus, "GdipCreateBitmapFromScan0");
        createIcon = dlsym(gdiplus, "GdipCreateHICONFromBitmap");
        disposeImage = dlsym(gdiplus, "GdipDisposeImage");
        if (!createBitmap || !createIcon || !disposeImage) { createBitmap = 0; return 0; }
    }
    if (createBitmap(size, size, 0, 0x26200A /* 32bpp ARGB */, 0, &bitmap) != 0) return 0;
    if (createIcon(bitmap, &icon) != 0) icon = 0;
    disposeImage(bitmap);
    *(void **)info = icon;
    return icon ? 1 : 0;
}
intptr_t SHGetFileInfoA(const void *p, int a, void *i, int s, int f) { return SHGetFileInfo(p, a, i, s, f); }
intptr_t SHGetFileInfoW(const void *p, int a, void *i, int s, int f) { return SHGetFileInfo(p, a, i, s, f); }

/* user32 */
int DestroyIcon(void *icon)
{
    static int (*disposeImage)(void *);
    if (!disposeImage) {
        void *gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (gdiplus) disposeImage = dlsym(gdiplus, "GdipDisposeImage");
    }
    return icon && disposeImage && disposeImage(icon) == 0;
}

/* ole32 */
void CoTaskMemFree(int mem) { }

/* mpr: an enumeration that finds nothing */
#define ERROR_NO_MORE_ITEMS 259
int WNetOpenEnum(int scope, int type, int usage, void *resource, intptr_t *handle) { *handle = 1; return 0; }
int WNetEnumResource(intptr_t handle, uint32_t *count, void *buffer, uint32_t *size) { *count = 0; return ERROR_NO_MORE_ITEMS; }
int WNetCloseEnum(intptr_t handle) { return 0; }

/* gdi32 */
int DeleteObject(intptr_t object) { return 1; }
