/* Stand-in for kernel32.dll's GetPrivateProfileString and WritePrivateProfileString, the two
   Windows profile (ini file) functions that readwriteinifile.vb declares; src/App.config maps
   kernel32.dll to this library under Mono. Mono passes a Declare's ByVal strings (marshalled as
   VBByRefStr) in UTF-8 and the StringBuilder as a UTF-16 buffer; the ini file is kept in UTF-16LE
   with a byte-order mark. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef uint16_t wch;

static size_t wlen(const wch *s) { size_t n = 0; while (s[n]) n++; return n; }

static int is_space(wch c) { return c == ' ' || c == '\t'; }

static wch lower(wch c) { return c >= 'A' && c <= 'Z' ? c + 32 : c; }

/* text[a, b) trimmed equals name, without regard to case */
static int same(const wch *text, size_t a, size_t b, const wch *name) {
    while (a < b && is_space(text[a])) a++;
    while (b > a && is_space(text[b - 1])) b--;
    size_t n = wlen(name);
    if (b - a != n) return 0;
    for (size_t i = 0; i < n; i++)
        if (lower(text[a + i]) != lower(name[i])) return 0;
    return 1;
}

/* A UTF-8 string in UTF-16 */
static wch *widen(const char *s) {
    const unsigned char *u = (const unsigned char *)(s ? s : "");
    wch *w = malloc((strlen((const char *)u) * 2 + 1) * sizeof(wch)), *q = w;
    while (*u) {
        unsigned c = *u++, more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        if (more) c &= 0x3F >> more;
        for (; more && (*u & 0xC0) == 0x80; more--) c = c << 6 | (*u++ & 0x3F);
        if (c >= 0x10000) { *q++ = (wch)(0xD800 | (c - 0x10000) >> 10); c = 0xDC00 | (c & 0x3FF); }
        *q++ = (wch)c;
    }
    *q = 0;
    return w;
}

/* The Windows file name, backslashes made '/' */
static FILE *open_file(const char *name, const char *mode) {
    char *path = strdup(name);
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    FILE *f = fopen(path, mode);
    free(path);
    return f;
}

/* The file's text without its byte-order mark; an empty text when the file is missing */
static wch *load(const char *file, size_t *len) {
    FILE *f = open_file(file, "rb");
    unsigned char *b = NULL;
    long n = 0;
    if (f) {
        fseek(f, 0, SEEK_END);
        n = ftell(f);
        fseek(f, 0, SEEK_SET);
        b = malloc(n + 1);
        n = (long)fread(b, 1, n, f);
        fclose(f);
    }
    wch *w = malloc((n + 1) * sizeof(wch));
    size_t k = 0;
    if (n >= 2 && b[0] == 0xFF && b[1] == 0xFE)
        for (long i = 2; i + 1 < n; i += 2) w[k++] = (wch)(b[i] | b[i + 1] << 8);
    else
        for (long i = 0; i < n; i++) w[k++] = b[i];
    free(b);
    *len = k;
    return w;
}

/* Finds the section and the key in it. *value gets the start and end of the key's value,
   *line the start and end of its line; else *line[0] is -1 and *last is the end of the section's
   last line that is not blank, or -1 when the section is missing. */
static void find(const wch *t, size_t len, const wch *app, const wch *key,
                 long line[2], long value[2], long *last) {
    int inside = 0;
    line[0] = *last = -1;
    for (size_t a = 0; a < len;) {
        size_t b = a;
        while (b < len && t[b] != '\n') b++;
        size_t e = b > a && t[b - 1] == '\r' ? b - 1 : b, s = a;
        while (s < e && is_space(t[s])) s++;
        if (s < e && t[s] == '[') {
            size_t c = s;
            while (c < e && t[c] != ']') c++;
            inside = same(t, s + 1, c, app);
            if (inside) *last = (long)e;
        } else if (inside && s < e) {
            *last = (long)e;
            size_t eq = s;
            while (eq < e && t[eq] != '=') eq++;
            if (eq < e && same(t, s, eq, key)) {
                size_t v = eq + 1, ve = e;
                while (v < ve && is_space(t[v])) v++;
                while (ve > v && is_space(t[ve - 1])) ve--;
                line[0] = (long)a; line[1] = (long)e; value[0] = (long)v; value[1] = (long)ve;
                return;
            }
        }
        a = b + 1;
    }
}

uint32_t GetPrivateProfileString(const char *app_name, const char *key_name, const char *def,
                                 wch *ret, uint32_t size, const char *file) {
    size_t len;
    long line[2], value[2], last;
    if (size == 0) return 0;
    wch *t = load(file, &len), *app = widen(app_name), *key = widen(key_name), *d = widen(def);
    find(t, len, app, key, line, value, &last);
    const wch *from = line[0] >= 0 ? t + value[0] : d;
    size_t n = line[0] >= 0 ? (size_t)(value[1] - value[0]) : wlen(d);
    if (n > size - 1) n = size - 1;
    for (size_t i = 0; i < n; i++) ret[i] = from[i];
    ret[n] = 0;
    free(t); free(app); free(key); free(d);
    return (uint32_t)n;
}

static void put(FILE *f, const wch *s, size_t n) {
    for (size_t i = 0; i < n; i++) { fputc(s[i] & 0xFF, f); fputc(s[i] >> 8, f); }
}

int WritePrivateProfileString(const char *app_name, const char *key_name, const char *string,
                              const char *file) {
    size_t len;
    long line[2], value[2], last;
    wch *t = load(file, &len), *app = widen(app_name), *key = widen(key_name), *str = widen(string);
    find(t, len, app, key, line, value, &last);
    FILE *f = open_file(file, "wb");
    int written = f != NULL;
    if (written) {
        /* The key's line is replaced, else the key goes after the section's last line, else
           the section is added at the end. */
        size_t at = line[0] >= 0 ? (size_t)line[0] : last >= 0 ? (size_t)last : len;
        size_t rest = line[0] >= 0 ? (size_t)line[1] : at;
        fputc(0xFF, f); fputc(0xFE, f);
        put(f, t, at);
        if (line[0] < 0 && len > 0 && (last >= 0 || t[len - 1] != '\n')) put(f, u"\r\n", 2);
        if (line[0] < 0 && last < 0) { put(f, u"[", 1); put(f, app, wlen(app)); put(f, u"]\r\n", 3); }
        put(f, key, wlen(key));
        put(f, u"=", 1);
        put(f, str, wlen(str));
        if (line[0] < 0 && last < 0) put(f, u"\r\n", 2);
        put(f, t + rest, len - rest);
        fclose(f);
    }
    free(t); free(app); free(key); free(str);
    return written;
}
