/* Stand-in for the Windows shell32, user32 and kernel32 calls that Module1 declares.
 * No Windows DLL exists under Mono on Linux, so this library answers them: icons are blank
 * libgdiplus bitmaps (an HICON under Mono is a GDI+ bitmap pointer), ShellExecuteEx prints
 * what Explorer was asked for, and there are no Windows string tables to load text from.
 * Built as libshell32.so and found by Mono under the names libUser32.so, libuser32.so and
 * libkernel32.so too. */
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, unsigned char *scan0, void **bitmap);
int GdipDisposeImage(void *image);

#define PIXEL_FORMAT_32BPP_ARGB 0x26200A
#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1
#define RT_GROUP_ICON 14

static void *blank_icon(int size)
{
    void *bitmap = NULL;
    GdipCreateBitmapFromScan0(size, size, 0, PIXEL_FORMAT_32BPP_ARGB, NULL, &bitmap);
    return bitmap;
}

static int exists(const char *path)
{
    struct stat st;
    return path != NULL && stat(path, &st) == 0;
}

static int read_at(FILE *f, long offset, void *buffer, size_t length)
{
    return fseek(f, offset, SEEK_SET) == 0 && fread(buffer, 1, length, f) == length;
}

/* The number of icon groups in the resource section of a PE file (.exe, .dll). */
static int count_pe_icon_groups(FILE *f)
{
    uint32_t pe_offset, signature, rva, size, section_rva, section_size, raw;
    uint16_t sections, optional_size, magic, named, ids, i;
    long optional, directory, table, resources = -1;
    uint8_t entry[8];

    if (!read_at(f, 0x3C, &pe_offset, 4) || !read_at(f, pe_offset, &signature, 4) || signature != 0x4550)
        return 0;
    read_at(f, pe_offset + 6, &sections, 2);
    read_at(f, pe_offset + 20, &optional_size, 2);
    optional = pe_offset + 24;
    read_at(f, optional, &magic, 2);
    directory = optional + (magic == 0x20B ? 112 : 96) + 2 * 8;
    if (!read_at(f, directory, &rva, 4) || !read_at(f, directory + 4, &size, 4) || rva == 0)
        return 0;
    table = optional + optional_size;
    for (i = 0; i < sections; i++) {
        read_at(f, table + i * 40 + 8, &section_size, 4);
        read_at(f, table + i * 40 + 12, &section_rva, 4);
        read_at(f, table + i * 40 + 20, &raw, 4);
        if (rva >= section_rva && rva < section_rva + section_size)
            resources = raw + (rva - section_rva);
    }
    if (resources < 0 || !read_at(f, resources + 12, &named, 2) || !read_at(f, resources + 14, &ids, 2))
        return 0;
    for (i = 0; i < named + ids; i++) {
        uint32_t id, offset;
        if (!read_at(f, resources + 16 + i * 8, entry, 8))
            return 0;
        memcpy(&id, entry, 4);
        memcpy(&offset, entry + 4, 4);
        if (id == RT_GROUP_ICON && (offset & 0x80000000u)) {
            uint16_t group_named, group_ids;
            long group = resources + (offset & 0x7FFFFFFFu);
            if (!read_at(f, group + 12, &group_named, 2) || !read_at(f, group + 14, &group_ids, 2))
                return 0;
            return group_named + group_ids;
        }
    }
    return 0;
}

/* As many icons as the file holds: an .ico its header's count, an .exe or .dll its icon groups. */
static int count_icons(const char *path)
{
    const char *extension = strrchr(path, '.');
    uint16_t header[3];
    int count = 0;
    FILE *f;

    if (extension == NULL || (f = fopen(path, "rb")) == NULL)
        return 0;
    if (strcasecmp(extension, ".ico") == 0) {
        if (read_at(f, 0, header, 6) && header[0] == 0 && header[1] == 1)
            count = header[2];
    } else if (strcasecmp(extension, ".exe") == 0 || strcasecmp(extension, ".dll") == 0) {
        count = count_pe_icon_groups(f);
    }
    fclose(f);
    return count;
}

/* A Windows file that is missing here (shell32.dll, regedit.exe ...) gives a blank placeholder. */
unsigned int ExtractIconEx(const char *file, int index, void **large, void **small, unsigned int icons)
{
    int count = 1;
    unsigned int extracted = 0;

    if (exists(file))
        count = count_icons(file);
    else
        index = 0;
    for (; extracted < icons && index >= 0 && index < count; index++, extracted++) {
        if (large != NULL)
            large[extracted] = blank_icon(32);
        if (small != NULL)
            small[extracted] = blank_icon(16);
    }
    return extracted;
}

int DestroyIcon(void *icon)
{
    return icon != NULL && GdipDisposeImage(icon) == 0;
}

typedef struct {
    void *hIcon;
    int32_t iIcon;
    int32_t dwAttributes;
    char *szDisplayName;
    char *szTypeName;
} SHFILEINFO;

void *SHGetFileInfo(const char *path, int attributes, SHFILEINFO *info, int size, int flags)
{
    if (!exists(path))
        return NULL;
    if (flags & SHGFI_ICON)
        info->hIcon = blank_icon((flags & SHGFI_SMALLICON) ? 16 : 32);
    return (void *)1;
}

typedef struct {
    int32_t cbSize, fMask, hwnd;
    char *lpVerb, *lpFile, *lpParameters, *lpDirectory;
    int32_t nShow, hInstApp, lpIDList;
    char *lpClass;
    int32_t hkeyClass, dwHotKey, hIcon, hProcess;
} SHELLEXECUTEINFO;

int ShellExecuteEx(SHELLEXECUTEINFO *info)
{
    printf("ShellExecuteEx: %s %s\n", info->lpVerb ? info->lpVerb : "", info->lpFile ? info->lpFile : "");
    fflush(stdout);
    return 1;
}

/* A library handle for a file that exists; a missing file fails with 0. */
int LoadLibraryA(const char *file)
{
    return exists(file) ? 1 : 0;
}

/* No Windows string table exists here, so no text is copied. */
int LoadStringA(int instance, unsigned int id, char *buffer, int buffer_max)
{
    return 0;
}
