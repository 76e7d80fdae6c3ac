/* Stand-in for the Windows DLL calls that Mono lacks on Linux: kernel32 GetVolumeInformationA
   (003_ActivationCube globalVariables.vb), kernel32 GetPrivateProfileString and
   WritePrivateProfileString (001_CubeOffice IniFile.vb), user32 SetForegroundWindow and FindWindowA
   (001_CubeOffice rito.vb). The dllmap entries in the .config files beside the assemblies point each
   call at the function of the same name here. Built by 003_ActivationCube's project:
   gcc -shared -fPIC -O2 -o libcubewin.so cubewin.c */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <libgen.h>
#include <sys/stat.h>
#include <sys/vfs.h>

#define MAXP 4096

/* percorso Windows -> Linux: le barre rovesciate diventano barre, come fa MONO_IOMAP */
static void percorso(const char *win, char *out)
{
    size_t i;
    snprintf(out, MAXP, "%s", win ? win : "");
    for (i = 0; out[i]; i++)
        if (out[i] == '\\') out[i] = '/';
}

/* cartella del programma: il primo argomento .exe della riga di comando di mono */
static int cartellaProgramma(char *out)
{
    char cmd[MAXP * 4], *a;
    size_t n, l;
    FILE *f = fopen("/proc/self/cmdline", "rb");
    if (!f) return 0;
    n = fread(cmd, 1, sizeof cmd - 1, f);
    fclose(f);
    cmd[n] = 0;
    for (a = cmd + strlen(cmd) + 1; a < cmd + n; a += strlen(a) + 1) {
        l = strlen(a);
        if (a[0] != '-' && l > 4 && !strcasecmp(a + l - 4, ".exe")) {
            snprintf(out, MAXP, "%s", a);
            snprintf(out, MAXP, "%s", dirname(out));
            return 1;
        }
    }
    return 0;
}

/* numero di serie del volume: l'identificativo del file system che contiene il percorso */
int GetVolumeInformationA(const char *root, char *volName, int volNameSize, unsigned int *serial,
                          unsigned int *maxLen, unsigned int *flags, char *fsName, int fsNameSize)
{
    char p[MAXP];
    struct statfs sf;
    struct stat st;
    int id[2];
    unsigned int numero;

    percorso(root, p);
    /* una radice con lettera di unita' ("C:\") qui non esiste: vale il volume da cui gira il programma */
    if (stat(p, &st) != 0 && (!cartellaProgramma(p) || stat(p, &st) != 0)) {
        strcpy(p, "/");
        if (stat(p, &st) != 0) return 0;
    }
    if (statfs(p, &sf) != 0) return 0;
    memcpy(id, &sf.f_fsid, sizeof id);
    numero = (unsigned int)(id[0] ^ id[1]);
    if (serial) *serial = numero ? numero : (unsigned int)st.st_dev;
    if (maxLen) *maxLen = (unsigned int)sf.f_namelen;
    if (flags) *flags = 0;
    if (volName && volNameSize > 0) volName[0] = 0;
    if (fsName && fsNameSize > 0) fsName[0] = 0;
    return 1;
}

/* toglie spazi, tabulazioni e fine riga all'inizio e alla fine */
static char *pulisci(char *s)
{
    char *e;
    while (*s == ' ' || *s == '\t') s++;
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
    return s;
}

/* riga "[sezione]": restituisce il nome, altrimenti NULL */
static char *sezioneDi(char *r)
{
    char *e;
    if (*r != '[' || !(e = strchr(r, ']'))) return NULL;
    *e = 0;
    return pulisci(r + 1);
}

/* riga "chiave=valore" della chiave cercata: restituisce il valore, altrimenti NULL */
static char *valoreDi(char *r, const char *chiave)
{
    char *u = strchr(r, '=');
    if (!u) return NULL;
    *u = 0;
    return strcasecmp(pulisci(r), chiave) ? NULL : pulisci(u + 1);
}

int GetPrivateProfileString(const char *sez, const char *chiave, const char *def, char *buf, int size,
                            const char *file)
{
    char p[MAXP], riga[MAXP], val[MAXP], *s, *v;
    int inSez = 0;
    size_t n;
    FILE *f;

    if (!buf || size <= 0) return 0;
    snprintf(riga, MAXP, "%s", def ? def : "");
    snprintf(val, MAXP, "%s", pulisci(riga));
    percorso(file, p);
    if (sez && chiave && (f = fopen(p, "r"))) {
        while (fgets(riga, sizeof riga, f)) {
            s = pulisci(riga);
            if (*s == '[') inSez = (v = sezioneDi(s)) && !strcasecmp(v, sez);
            else if (inSez && (v = valoreDi(s, chiave))) {
                snprintf(val, MAXP, "%s", v);
                break;
            }
        }
        fclose(f);
    }
    n = strlen(val);
    if (n > (size_t)size - 1) n = size - 1;
    memcpy(buf, val, n);
    buf[n] = 0;
    return (int)n;
}

int WritePrivateProfileString(const char *sez, const char *chiave, const char *valore, const char *file)
{
    char p[MAXP], riga[MAXP], *testo = NULL, *r, *fine, *s, *v;
    int inSez = 0, trovataSez = 0, scritto = 0;
    long n = 0;
    FILE *f;

    if (!sez || !chiave || !valore) return 0;
    percorso(file, p);
    if ((f = fopen(p, "rb"))) {
        fseek(f, 0, SEEK_END);
        n = ftell(f);
        fseek(f, 0, SEEK_SET);
        testo = malloc(n + 1);
        n = (long)fread(testo, 1, n, f);
        testo[n] = 0;
        fclose(f);
    }
    if (!(f = fopen(p, "w"))) {
        free(testo);
        return 0;
    }
    for (r = testo; r && *r; r = fine) {
        fine = strchr(r, '\n');
        fine = fine ? fine + 1 : r + strlen(r);
        snprintf(riga, sizeof riga, "%.*s", (int)(fine - r), r);
        s = pulisci(riga);
        if (*s == '[') {
            if (inSez && !scritto) scritto = fprintf(f, "%s=%s\n", chiave, valore) > 0;
            inSez = (v = sezioneDi(s)) && !strcasecmp(v, sez);
            trovataSez |= inSez;
        } else if (inSez && !scritto && valoreDi(s, chiave)) {
            scritto = fprintf(f, "%s=%s\n", chiave, valore) > 0;
            continue;
        }
        fwrite(r, 1, fine - r, f);
        if (fine[-1] != '\n') fputc('\n', f);
    }
    if (!scritto) {
        if (!trovataSez) fprintf(f, "[%s]\n", sez);
        fprintf(f, "%s=%s\n", chiave, valore);
    }
    free(testo);
    return fclose(f) == 0;
}

int SetForegroundWindow(void *hwnd)
{
    return 1;
}

void *FindWindowA(const char *classe, const char *titolo)
{
    return NULL;
}
