/* Stand-in for GetPrivateProfileStringA of the Windows kernel32.dll, which exists only on
   Windows. Form1 reaches it through a Declare, which only native code can answer: the build
   compiles this file into libkernel32.so beside aspirateur.exe, where Mono finds it.
   It reads the INI-style file, finds the [section] and the key without regard to case, and
   copies the value, trimmed, with one terminating NUL into the caller's buffer: at most
   nSize - 1 bytes of value. Mono turns the buffer back into a string as UTF-8, so the UTF-8
   continuation bytes (0x80 to 0xBF) that directly follow the NUL, left of a longer value that
   held an accented letter, become spaces within nSize; nothing else after the NUL changes.
   It returns the length copied. The default stands in for a missing file, section or key. */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *s)
{
    char *fin;
    while (isspace((unsigned char)*s)) s++;
    fin = s + strlen(s);
    while (fin > s && isspace((unsigned char)fin[-1])) *--fin = '\0';
    return s;
}

unsigned int GetPrivateProfileStringA(const char *section, const char *cle, const char *defaut,
                                      char *retour, unsigned int taille, const char *fichier)
{
    char ligne[4096], *l, *egal, *valeur = NULL;
    int dans_section = 0;
    size_t n = 0, i;
    FILE *f = fopen(fichier, "r");

    while (f && !valeur && fgets(ligne, sizeof ligne, f)) {
        l = trim(ligne);
        if (*l == '[') {
            if ((egal = strchr(l, ']')) != NULL) *egal = '\0';
            dans_section = strcasecmp(trim(l + 1), section) == 0;
        } else if (dans_section && (egal = strchr(l, '=')) != NULL) {
            *egal = '\0';
            if (strcasecmp(trim(l), cle) == 0) valeur = trim(egal + 1);
        }
    }
    if (!valeur) valeur = (char *)defaut;
    if (taille > 0) {
        n = strlen(valeur);
        if (n > taille - 1) n = taille - 1;
        memcpy(retour, valeur, n);
        retour[n] = '\0';
        for (i = n + 1; i < taille && ((unsigned char)retour[i] & 0xC0) == 0x80; i++) retour[i] = ' ';
    }
    if (f) fclose(f);
    return (unsigned int)n;
}
