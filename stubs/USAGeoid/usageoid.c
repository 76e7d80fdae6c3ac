/* Stand-in for USAGeoid.dll, the native library of the NGS geoid models that 006_RefSystemDatum
   USAGeodInterop.vb declares (obsato_usageoid_setGeoidsRootFolder, obsato_usageoid_getUndulation).
   It reads the NGS GEOID12B binary grids (*g2012b*.bin) in the root folder: header of four doubles
   (south latitude, west longitude 0..360, latitude step, longitude step, degrees) and three int32
   (rows, columns, kind = 1), then rows*columns float32 undulations in metres, rows from south to
   north, each from west to east; either byte order. The undulation is interpolated bilinearly in the
   grid that holds the point; NaN when no grid holds it. Mono finds it as libUSAGeoid.so beside
   RefSystemDatum.dll. Built by 006_RefSystemDatum's project:
   gcc -shared -fPIC -O2 -o libUSAGeoid.so usageoid.c -lm */
#define _GNU_SOURCE
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <math.h>
#include <dirent.h>

#define MODEL_GEOID12B 13

static char root[4096];

void obsato_usageoid_setGeoidsRootFolder(const char *folder)
{
    snprintf(root, sizeof root, "%s", folder ? folder : "");
}

static void swap(void *p, int n)
{
    unsigned char *b = p, t;
    for (int i = 0; i < n / 2; i++) { t = b[i]; b[i] = b[n - 1 - i]; b[n - 1 - i] = t; }
}

/* Undulation from one grid file, or NAN if the point is outside it. */
static double from_grid(const char *path, double lat, double lon)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NAN;
    double h[4];
    int32_t n[3];
    double u = NAN;
    if (fread(h, sizeof h, 1, f) == 1 && fread(n, sizeof n, 1, f) == 1) {
        int swapped = n[2] != 1;
        if (swapped) {
            for (int i = 0; i < 4; i++) swap(&h[i], 8);
            for (int i = 0; i < 3; i++) swap(&n[i], 4);
        }
        double y = (lat - h[0]) / h[2], x = (lon - h[1]) / h[3];
        if (n[2] == 1 && n[0] > 1 && n[1] > 1 && y >= 0 && x >= 0 && y <= n[0] - 1 && x <= n[1] - 1) {
            int r = (int)y, c = (int)x;
            if (r > n[0] - 2) r = n[0] - 2;
            if (c > n[1] - 2) c = n[1] - 2;
            float v[4];
            int ok = 1;
            for (int k = 0; k < 2 && ok; k++) {
                fseek(f, 44 + ((long)(r + k) * n[1] + c) * 4, SEEK_SET);
                ok = fread(&v[2 * k], 4, 2, f) == 2;
            }
            if (ok) {
                if (swapped) for (int k = 0; k < 4; k++) swap(&v[k], 4);
                double ty = y - r, tx = x - c;
                u = (1 - ty) * ((1 - tx) * v[0] + tx * v[1]) + ty * ((1 - tx) * v[2] + tx * v[3]);
            }
        }
    }
    fclose(f);
    return u;
}

double obsato_usageoid_getUndulation(int iModel, double latDeg, double lonDeg)
{
    if (iModel != MODEL_GEOID12B) return NAN;
    if (lonDeg < 0) lonDeg += 360;
    DIR *d = opendir(root);
    if (!d) return NAN;
    double u = NAN;
    struct dirent *e;
    char path[8192];
    while (isnan(u) && (e = readdir(d)) != NULL) {
        size_t l = strlen(e->d_name);
        if (l < 4 || strcasecmp(e->d_name + l - 4, ".bin") != 0 || !strcasestr(e->d_name, "g2012b")) continue;
        snprintf(path, sizeof path, "%s/%s", root, e->d_name);
        u = from_grid(path, latDeg, lonDeg);
    }
    closedir(d);
    return u;
}
