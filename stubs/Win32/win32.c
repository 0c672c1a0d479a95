/* Stands in for kernel32's profile API (Get/WritePrivateProfileString, GetSystemDirectory, GetWindowsDirectory) and user32's GetSystemMenu/RemoveMenu. */
#include <ctype.h>
#include <pthread.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

/* One call at a time, as Windows serialises the profile calls; a written file replaces the old
   one whole (rename), so a reader never sees it half written. */
static pthread_mutex_t trava = PTHREAD_MUTEX_INITIALIZER;

/* Windows path -> this machine's path: "\" becomes "/", repeated separators fold, and a name that
   does not exist is looked up ignoring case, as Windows does. */
static void caminho(const char *in, char *out, size_t n)
{
    char tmp[4096];
    size_t j = 0;
    for (size_t i = 0; in[i] && j + 1 < sizeof tmp; i++) {
        char c = in[i] == '\\' ? '/' : in[i];
        if (c == '/' && j > 0 && tmp[j - 1] == '/') continue;
        tmp[j++] = c;
    }
    tmp[j] = 0;
    snprintf(out, n, "%s", tmp);
    char *barra = strrchr(tmp, '/');
    FILE *f = fopen(tmp, "r");
    if (f) { fclose(f); return; }
    const char *nome = barra ? barra + 1 : tmp;
    char pasta[4096];
    if (barra) { snprintf(pasta, sizeof pasta, "%.*s", (int)(barra - tmp), tmp); if (!pasta[0]) strcpy(pasta, "/"); }
    else strcpy(pasta, ".");
    DIR *d = opendir(pasta);
    if (!d) return;
    struct dirent *e;
    while ((e = readdir(d)))
        if (strcasecmp(e->d_name, nome) == 0) {
            snprintf(out, n, "%s%s%s", barra ? pasta : "", barra && strcmp(pasta, "/") ? "/" : "", e->d_name);
            break;
        }
    closedir(d);
}

static char *apara(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *f = s + strlen(s);
    while (f > s && isspace((unsigned char)f[-1])) *--f = 0;
    return s;
}

/* Section name of a "[name]" line, or NULL. */
static char *secao_da_linha(char *l)
{
    l = apara(l);
    if (*l != '[') return NULL;
    char *f = strchr(l, ']');
    if (!f) return NULL;
    *f = 0;
    return apara(l + 1);
}


/* Mono copies a VB "ByVal As String" argument back into the caller's variable, reading as many
   UTF-8 bytes as the string has characters; a character of more than one byte would break it
   there. So once used, such an argument is left with one byte per character: accented Latin
   letters without their accent, anything else '?'. */
static void um_byte_por_caractere(char *s)
{
    static const char latin[] = "AAAAAAACEEEEIIIIDNOOOOOxOUUUUYTsaaaaaaaceeeeiiiidnooooo/ouuuuyty";
    if (!s) return;
    unsigned char *in = (unsigned char *)s, *out = (unsigned char *)s;
    while (*in) {
        unsigned c = *in, cp = c, n = 1;
        if (c >= 0xF0) { n = 4; cp = c & 7; } else if (c >= 0xE0) { n = 3; cp = c & 15; } else if (c >= 0xC0) { n = 2; cp = c & 31; }
        for (unsigned k = 1; k < n && in[k]; k++) cp = (cp << 6) | (in[k] & 63);
        for (unsigned k = 0; k < n && *in; k++) in++;
        *out++ = cp < 0x80 ? (unsigned char)cp : cp >= 0xC0 && cp <= 0xFF ? latin[cp - 0xC0] : '?';
    }
    *out = 0;
}

static long copia(char *dest, long tam, const char *src)
{
    if (!dest || tam <= 0) return 0;
    long n = (long)strlen(src);
    if (n > tam - 1) n = tam - 1;
    while (n > 0 && ((unsigned char)src[n] & 0xC0) == 0x80) n--; /* whole characters only */
    memcpy(dest, src, n);
    dest[n] = 0;
    long chars = 0; /* the count in characters, as the caller cuts the returned string by it */
    for (long i = 0; i < n; i++) if (((unsigned char)dest[i] & 0xC0) != 0x80) chars++;
    return chars;
}

static long le_perfil(const char *secao, const char *chave, const char *padrao,
                      char *retorno, long tamanho, const char *arquivo)
{
    char nome[4096], linha[8192], atual[8192] = "";
    caminho(arquivo ? arquivo : "", nome, sizeof nome);
    FILE *f = fopen(nome, "r");
    if (f) {
        while (fgets(linha, sizeof linha, f)) {
            char copiaLinha[8192];
            strcpy(copiaLinha, linha);
            char *s = secao_da_linha(copiaLinha);
            if (s) { snprintf(atual, sizeof atual, "%s", s); continue; }
            if (!secao || strcasecmp(atual, secao)) continue;
            char *igual = strchr(linha, '=');
            if (!igual) continue;
            *igual = 0;
            char k[8192];
            snprintf(k, sizeof k, "%s", chave ? chave : "");
            if (chave && strcasecmp(apara(linha), apara(k)) == 0) {
                char *v = apara(igual + 1);
                size_t n = strlen(v);
                if (n >= 2 && (v[0] == '"' || v[0] == '\'') && v[n - 1] == v[0]) { v[n - 1] = 0; v++; }
                fclose(f);
                return copia(retorno, tamanho, v);
            }
        }
        fclose(f);
    }
    return copia(retorno, tamanho, padrao ? padrao : "");
}

long GetPrivateProfileString(char *secao, char *chave, char *padrao, char *retorno, long tamanho, char *arquivo)
{
    pthread_mutex_lock(&trava);
    long n = le_perfil(secao, chave, padrao, retorno, tamanho, arquivo);
    pthread_mutex_unlock(&trava);
    um_byte_por_caractere(secao); um_byte_por_caractere(chave); um_byte_por_caractere(padrao); um_byte_por_caractere(arquivo);
    return n;
}

long GetPrivateProfileStringA(char *s, char *k, char *d, char *r, long t, char *a)
{ return GetPrivateProfileString(s, k, d, r, t, a); }

/* Writes key=value in section (made when missing); a NULL value deletes the key, a NULL key the section. */
static long grava_perfil(const char *secao, const char *chave, const char *valor, const char *arquivo)
{
    char nome[4096], linha[8192], atual[8192] = "", ch[8192];
    if (!secao || !arquivo) return 0;
    if (chave) { snprintf(ch, sizeof ch, "%s", chave); chave = apara(ch); } /* "Chave " is the key Chave, as on Windows */
    caminho(arquivo, nome, sizeof nome);
    FILE *f = fopen(nome, "r");
    size_t cap = 1 << 16, len = 0;
    char *saida = malloc(cap);
    int naSecao = 0, feito = 0, achouSecao = 0;
#define PUT(str) do { size_t _n = strlen(str); while (len + _n + 1 > cap) saida = realloc(saida, cap *= 2); memcpy(saida + len, str, _n); len += _n; } while (0)
    char nova[16384];
    if (chave && valor) snprintf(nova, sizeof nova, "%s=%s\n", chave, valor); else nova[0] = 0;
    if (f) {
        while (fgets(linha, sizeof linha, f)) {
            char copiaLinha[8192];
            strcpy(copiaLinha, linha);
            char *s = secao_da_linha(copiaLinha);
            if (s) {
                if (naSecao && !feito) { PUT(nova); feito = 1; }
                naSecao = strcasecmp(s, secao) == 0;
                if (naSecao) achouSecao = 1;
                snprintf(atual, sizeof atual, "%s", s);
                if (naSecao && !chave) continue;
                PUT(linha);
                if (linha[strlen(linha) - 1] != '\n') PUT("\n");
                continue;
            }
            if (naSecao) {
                if (!chave) continue;
                char k[8192];
                strcpy(k, linha);
                char *igual = strchr(k, '=');
                if (igual) {
                    *igual = 0;
                    if (strcasecmp(apara(k), chave) == 0) {
                        if (!feito) { PUT(nova); feito = 1; }
                        continue;
                    }
                }
            }
            PUT(linha);
            if (linha[strlen(linha) - 1] != '\n') PUT("\n");
        }
        fclose(f);
    }
    if (chave && valor && !feito) {
        if (!achouSecao) { PUT("["); PUT(secao); PUT("]\n"); }
        PUT(nova);
    }
    char novo[4200];
    snprintf(novo, sizeof novo, "%s.%d.tmp", nome, (int)getpid());
    f = fopen(novo, "w");
    if (!f) { free(saida); return 0; }
    fwrite(saida, 1, len, f);
    fclose(f);
    free(saida);
    return rename(novo, nome) == 0;
}

long WritePrivateProfileString(char *secao, char *chave, char *valor, char *arquivo)
{
    pthread_mutex_lock(&trava);
    long r = grava_perfil(secao, chave, valor, arquivo);
    pthread_mutex_unlock(&trava);
    um_byte_por_caractere(secao); um_byte_por_caractere(chave); um_byte_por_caractere(valor); um_byte_por_caractere(arquivo);
    return r;
}

long WritePrivateProfileStringA(char *s, char *k, char *v, char *a)
{ return WritePrivateProfileString(s, k, v, a); }

/* The system and Windows folders of this machine. */
static long pasta(const char *p, char *buf, long tam)
{
    long n = (long)strlen(p);
    if (!buf || tam <= n) return n + 1;
    strcpy(buf, p);
    return n;
}
long GetSystemDirectoryA(char *buf, long tam) { return pasta("/usr/lib", buf, tam); }
long GetWindowsDirectoryA(char *buf, long tam) { return pasta("/", buf, tam); }

/* Mono's WinForms draws no Windows system menu, so there is none to get or change. */
int GetSystemMenu(int hwnd, int reverter) { (void)hwnd; (void)reverter; return 0; }
int RemoveMenu(int menu, int posicao, int flags) { (void)menu; (void)posicao; (void)flags; return 0; }
