/*
 * Stand-in for the Windows display adapter and colour-profile calls that RALROTEC.vb imports
 * from gdi32.dll (display DCs, gamma tables, ICM profiles of a DC) and mscms.dll (colour
 * profiles). It is not Windows' code: src/App.config maps those DLL names to this library.
 *
 * Displays 1 to NDISP each hold a 3 x 256 gamma table (red, green, blue), linear at first, for
 * the life of the process. A display's profiles are the files in $STUB_COLOR_DIR/DISPLAYn, in
 * name order; its current profile is at first the first of them. Profiles are read with
 * Little CMS.
 */
#include <dirent.h>
#include <iconv.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <lcms2.h>

#define NDISP 4

typedef struct { void *h; } HPROFILE;
typedef struct { int type; const unsigned short *data; int size; } PROFILE;
typedef int (*ENUMPROC)(const char *path, int param);

/* A display DC is the address of the display's entry. */
static struct display {
    int ready;
    unsigned short ramp[3 * 256];
    char current[PATH_MAX];
} displays[NDISP];

int EnumICMProfilesW(void *hdc, ENUMPROC proc, int param);

static int keep_current(const char *path, int index)
{
    snprintf(displays[index].current, PATH_MAX, "%s", path);
    return 0;
}

/* A non-NULL handle that this library did not make (such as Graphics.GetHdc gives) is display 1. */
static struct display *lookup(void *hdc)
{
    struct display *d = hdc;
    int i;
    if (!hdc) return NULL;
    if ((char *)d < (char *)displays || (char *)d >= (char *)(displays + NDISP)) d = displays;
    if (!d->ready) {
        d->ready = 1;
        for (i = 0; i < 256; i++) d->ramp[i] = d->ramp[256 + i] = d->ramp[512 + i] = i * 257;
        EnumICMProfilesW(d, keep_current, (int)(d - displays));
    }
    return d;
}

static size_t convert(const char *to, const char *from, const void *in, size_t inlen, void *out, size_t outlen)
{
    iconv_t cd = iconv_open(to, from);
    char *i = (char *)in, *o = out;
    size_t left = outlen;
    iconv(cd, &i, &inlen, &o, &left);
    iconv_close(cd);
    return outlen - left;
}

static void to_utf8(const unsigned short *w, char *s)
{
    size_t n = 0;
    while (w[n]) n++;
    s[convert("UTF-8", "UTF-16LE", w, n * 2, s, PATH_MAX - 1)] = 0;
}

void *CreateDCA(const char *driver, const char *device, void *n1, void *n2)
{
    int n;
    char rest;
    if (!driver || strcmp(driver, "DISPLAY") || !device) return NULL;
    if (sscanf(device, "\\\\.\\DISPLAY%d%c", &n, &rest) != 1 || n < 1 || n > NDISP) return NULL;
    return &displays[n - 1];
}

int DeleteDC(void *hdc)
{
    return hdc != NULL;
}

int GetDeviceGammaRamp(void *hdc, unsigned short *ramp)
{
    struct display *d = lookup(hdc);
    if (!d) return 0;
    memcpy(ramp, d->ramp, sizeof d->ramp);
    return 1;
}

int SetDeviceGammaRamp(void *hdc, const unsigned short *ramp)
{
    struct display *d = lookup(hdc);
    if (!d) return 0;
    memcpy(d->ramp, ramp, sizeof d->ramp);
    return 1;
}

static int not_dot(const struct dirent *e)
{
    return e->d_name[0] != '.';
}

/* Calls proc with each profile's full path, in name order, until it returns 0. */
int EnumICMProfilesW(void *hdc, ENUMPROC proc, int param)
{
    struct display *d = lookup(hdc);
    const char *root = getenv("STUB_COLOR_DIR");
    struct dirent **names;
    char dir[PATH_MAX], path[PATH_MAX];
    int n, i, result = -1;
    if (!d || !root) return -1;
    snprintf(dir, sizeof dir, "%s/DISPLAY%d", root, (int)(d - displays) + 1);
    n = scandir(dir, &names, not_dot, alphasort);
    for (i = 0; i < n; i++) {
        snprintf(path, sizeof path, "%s/%s", dir, names[i]->d_name);
        if (result != 0) result = proc(path, param);
        free(names[i]);
    }
    if (n >= 0) free(names);
    return result;
}

/* *len is in characters, NUL included. */
int GetICMProfileW(void *hdc, int *len, unsigned short *buffer)
{
    struct display *d = lookup(hdc);
    unsigned short name[PATH_MAX];
    int n;
    if (!d || !d->current[0]) return 0;
    n = convert("UTF-16LE", "UTF-8", d->current, strlen(d->current), name, sizeof name - 2) / 2;
    name[n] = 0;
    if (!buffer || *len < n + 1) {
        *len = n + 1;
        return 0;
    }
    memcpy(buffer, name, (n + 1) * 2);
    return 1;
}

int SetICMProfileW(void *hdc, const unsigned short *name)
{
    struct display *d = lookup(hdc);
    char path[PATH_MAX];
    struct stat st;
    if (!d || !name) return 0;
    to_utf8(name, path);
    if (stat(path, &st) || !S_ISREG(st.st_mode)) return 0;
    strcpy(d->current, path);
    return 1;
}

/* Opens the file that a type 1 (file name) descriptor names; NULL where it is not a profile. */
HPROFILE OpenColorProfileW(const PROFILE *profile, int access, int share, int create)
{
    HPROFILE p = { NULL };
    char path[PATH_MAX];
    if (!profile || profile->type != 1 || !profile->data) return p;
    to_utf8(profile->data, path);
    p.h = cmsOpenProfileFromFile(path, "r");
    return p;
}

int CloseColorProfile(HPROFILE p)
{
    return p.h && cmsCloseProfile(p.h);
}

/* Copies the element's raw bytes from offset, at most *pcb of them, and sets *pcb to the count. */
int GetColorProfileElement(HPROFILE p, unsigned int tag, unsigned int offset, unsigned int *pcb, void *buffer, int *reference)
{
    cmsUInt32Number size = p.h ? cmsReadRawTag(p.h, tag, NULL, 0) : 0;
    unsigned char *data;
    if (!size || offset > size) return 0;
    data = malloc(size);
    cmsReadRawTag(p.h, tag, data, size);
    if (*pcb > size - offset) *pcb = size - offset;
    memcpy(buffer, data + offset, *pcb);
    free(data);
    if (reference) *reference = 0;
    return 1;
}
