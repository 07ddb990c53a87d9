/* Stand-in for the two kernel32.dll functions that src/inifile.vb declares,
   GetPrivateProfileString and WritePrivateProfileString, for Mono on Linux.
   Loaded with LD_PRELOAD; strings come in as UTF-8. A file that begins with
   FF FE is UTF-16LE text after that mark, any other UTF-8; lines end with CR LF. */
#include <ctype.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static int utf16;

static char *conv(const char *to, const char *from, char *s, size_t n, size_t *m) {
    size_t left = n * 2 + 1;
    char *r = malloc(left), *q = r;
    iconv_t cd = iconv_open(to, from);
    iconv(cd, &s, &n, &q, &left);
    iconv_close(cd);
    *q = 0;
    *m = q - r;
    return r;
}

/* The whole file as UTF-8 text, or NULL when it is missing. */
static char *load(const char *file) {
    FILE *f = fopen(file, "rb");
    utf16 = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    size_t n = ftell(f), m;
    char *raw = malloc(n + 1), *text;
    rewind(f);
    n = fread(raw, 1, n, f);
    fclose(f);
    raw[n] = 0;
    utf16 = n >= 2 && (unsigned char)raw[0] == 0xFF && (unsigned char)raw[1] == 0xFE;
    if (!utf16) return raw;
    text = conv("UTF-8", "UTF-16LE", raw + 2, n - 2, &m);
    free(raw);
    return text;
}

/* Cuts off the next line of *p without its CR LF; NULL at the end. */
static char *next(char **p) {
    char *s = *p, *e;
    if (!s || !*s) return NULL;
    e = strchr(s, '\n');
    *p = e ? e + 1 : s + strlen(s);
    if (e) *e = 0;
    size_t n = strlen(s);
    if (n && s[n - 1] == '\r') s[n - 1] = 0;
    return s;
}

static char *trim(char *s) {
    char *e = s + strlen(s);
    while (isspace((unsigned char)*s)) s++;
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* The name of a "[name]" line, or NULL. */
static char *section(char *s) {
    char *e = strchr(s = trim(s), ']');
    if (*s != '[' || !e) return NULL;
    *e = 0;
    return trim(s + 1);
}

/* The value of a "key=value" line with the given key, or NULL. */
static char *value(char *s, const char *key) {
    char *e = strchr(s, '=');
    if (!e) return NULL;
    *e = 0;
    return strcasecmp(trim(s), key) ? NULL : trim(e + 1);
}

unsigned GetPrivateProfileString(const char *sec, const char *key, const char *def,
                                 char *buf, unsigned size, const char *file) {
    char *text = load(file), *p = text, *line, *name, *val = NULL;
    int in = 0;
    while (!val && (line = next(&p))) {
        if ((name = section(line))) in = !strcasecmp(name, sec);
        else if (in) val = value(line, key);
    }
    if (!val) val = (char *)def;
    size_t n = strlen(val);
    if (n > size - 1) n = size - 1;
    memcpy(buf, val, n);
    buf[n] = 0;
    free(text);
    return n;
}

/* Sets key to val in section sec; a NULL val deletes the key, a NULL key the section. */
int WritePrivateProfileString(const char *sec, const char *key, const char *val, const char *file) {
    char *text = load(file), *p = text, *line, *out;
    size_t len;
    int in = 0, found = 0, done = !key || !val;
    FILE *o = open_memstream(&out, &len), *f;
    while ((line = next(&p))) {
        char *t = strdup(line), *name = section(t);
        int drop = 0;
        if (name) {
            if (in && !done) fprintf(o, "%s=%s\r\n", key, val);
            done |= in;
            in = !strcasecmp(name, sec);
            found |= in;
        } else if (in && key && value(t, key)) {
            if (!done) fprintf(o, "%s=%s\r\n", key, val);
            done = drop = 1;
        }
        if (!drop && (key || !in)) fprintf(o, "%s\r\n", line);
        free(t);
    }
    if (!done && !found) fprintf(o, "[%s]\r\n", sec);
    if (!done) fprintf(o, "%s=%s\r\n", key, val);
    fclose(o);
    if ((f = fopen(file, "wb"))) {
        if (utf16) {
            char *w = conv("UTF-16LE", "UTF-8", out, len, &len);
            fwrite("\xFF\xFE", 1, 2, f);
            fwrite(w, 1, len, f);
            free(w);
        } else fwrite(out, 1, len, f);
        fclose(f);
    }
    free(out);
    free(text);
    return f != NULL;
}
