/*
 * Stands in for the Windows ini-file functions of kernel32 (GetPrivateProfileStringA,
 * WritePrivateProfileStringA, GetPrivateProfileSectionNames) and Sleep, so the program runs
 * under Mono, which has no kernel32. Built as libkernel32.so; the dllmap in PCDMIS_OI.exe.config
 * sends the program's "kernel32" and "kernel32.dll" calls here.
 *
 * Behaves as the documented Windows functions: section and key names match regardless of case,
 * values come back trimmed (and without surrounding quotes), lists are null-separated with an
 * extra null at the end, a null value deletes the key and a null key the whole section. File
 * bytes are kept as they are (ANSI) and the file's line endings are kept; a new file gets CRLF.
 * Paths come in Windows style, so backslashes become slashes.
 */
#include <errno.h>
#include <pthread.h>
#include <sched.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

typedef struct { char *s; size_t n; } span;
typedef struct { char *data; span *lines; size_t count; size_t bom; const char *eol; } ini;

static pthread_mutex_t ini_lock = PTHREAD_MUTEX_INITIALIZER;

static span trim(char *s, size_t n)
{
    while (n && (*s == ' ' || *s == '\t')) { s++; n--; }
    while (n && (s[n - 1] == ' ' || s[n - 1] == '\t' || s[n - 1] == '\r')) n--;
    span t = { s, n };
    return t;
}

static char *unix_path(const char *p)
{
    char *q = strdup(p);
    for (char *c = q; c && *c; c++) if (*c == '\\') *c = '/';
    return q;
}

/* Reads the whole file and splits it into lines; a missing file is an empty one. */
static void load(const char *file, ini *f)
{
    memset(f, 0, sizeof *f);
    f->eol = "\r\n";
    char *path = unix_path(file);
    FILE *fp = path ? fopen(path, "rb") : NULL;
    free(path);
    size_t len = 0, cap = 4096;
    f->data = malloc(cap);
    if (fp) {
        size_t r;
        while ((r = fread(f->data + len, 1, cap - len, fp)) > 0)
            if ((len += r) == cap) f->data = realloc(f->data, cap *= 2);
        fclose(fp);
    }
    if (len >= 3 && memcmp(f->data, "\xEF\xBB\xBF", 3) == 0) f->bom = 3;
    char *nl = memchr(f->data, '\n', len);
    if (nl && (nl == f->data || nl[-1] != '\r')) f->eol = "\n";
    f->lines = malloc(sizeof(span) * (len + 1));
    for (size_t i = f->bom; i < len;) {
        char *e = memchr(f->data + i, '\n', len - i);
        size_t n = e ? (size_t)(e - (f->data + i)) : len - i;
        span l = { f->data + i, (n && f->data[i + n - 1] == '\r') ? n - 1 : n };
        f->lines[f->count++] = l;
        i += n + 1;
    }
}

static void unload(ini *f) { free(f->data); free(f->lines); }

static int section_of(span line, span *name)
{
    span t = trim(line.s, line.n);
    if (!t.n || t.s[0] != '[') return 0;
    char *e = memchr(t.s, ']', t.n);
    if (!e) return 0;
    *name = trim(t.s + 1, (size_t)(e - t.s - 1));
    return 1;
}

static int key_of(span line, span *key, span *val)
{
    span t = trim(line.s, line.n);
    if (!t.n || t.s[0] == ';' || t.s[0] == '[') return 0;
    char *eq = memchr(t.s, '=', t.n);
    *key = trim(t.s, eq ? (size_t)(eq - t.s) : t.n);
    *val = eq ? trim(eq + 1, (size_t)(t.s + t.n - eq - 1)) : (span){ t.s + t.n, 0 };
    return key->n > 0;
}

static int same(span a, const char *b)
{
    while (*b == ' ' || *b == '\t') b++;
    size_t n = strlen(b);
    while (n && (b[n - 1] == ' ' || b[n - 1] == '\t')) n--;
    return a.n == n && strncasecmp(a.s, b, n) == 0;
}

/* Finds the first section called app: its header line and the line after its last line. */
static int find_section(ini *f, const char *app, size_t *start, size_t *end)
{
    span name;
    for (size_t i = 0; i < f->count; i++) {
        if (!section_of(f->lines[i], &name) || !same(name, app)) continue;
        size_t j = i + 1;
        while (j < f->count && !section_of(f->lines[j], &name)) j++;
        *start = i; *end = j;
        return 1;
    }
    return 0;
}

/* Adds a name to a double-null-ended list; a name that does not fit is cut and ends the list. */
static void list_add(char *buf, size_t size, size_t *pos, int *full, span name)
{
    if (*full) return;
    if (*pos + name.n + 2 > size) {
        memcpy(buf + *pos, name.s, size - 2 > *pos ? size - 2 - *pos : 0);
        buf[size - 2] = buf[size - 1] = 0;
        *pos = size - 2; *full = 1;
        return;
    }
    memcpy(buf + *pos, name.s, name.n);
    *pos += name.n;
    buf[(*pos)++] = 0;
}

unsigned int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                      char *buf, unsigned int size, const char *file)
{
    if (!buf || !size) return 0;
    if (!file) { buf[0] = 0; return 0; }
    ini f;
    span name, val, v = { NULL, 0 };
    size_t pos = 0, s0, s1;
    int full = 0, listing = !app || !key, found = 0;
    pthread_mutex_lock(&ini_lock);
    load(file, &f);
    if (listing && size < 2) {
        buf[0] = 0;
    } else if (!app) {
        for (size_t i = 0; i < f.count; i++)
            if (section_of(f.lines[i], &name)) list_add(buf, size, &pos, &full, name);
    } else if (find_section(&f, app, &s0, &s1)) {
        for (size_t i = s0 + 1; i < s1 && !found; i++) {
            if (!key_of(f.lines[i], &name, &val)) continue;
            if (!key) list_add(buf, size, &pos, &full, name);
            else if (same(name, key)) { v = val; found = 1; }
        }
    }
    if (listing) {
        if (!full && size >= 2) { buf[pos] = 0; if (!pos) buf[1] = 0; }
    } else {
        if (!found) { char *d = (char *)(def ? def : ""); v = trim(d, strlen(d)); }
        else if (v.n >= 2 && (v.s[0] == '"' || v.s[0] == '\'') && v.s[v.n - 1] == v.s[0]) { v.s++; v.n -= 2; }
        pos = v.n < size ? v.n : size - 1;
        memmove(buf, v.s, pos);
        buf[pos] = 0;
    }
    unload(&f);
    pthread_mutex_unlock(&ini_lock);
    return (unsigned int)pos;
}

unsigned int GetPrivateProfileSectionNames(char *buf, unsigned int size, const char *file)
{
    return GetPrivateProfileStringA(NULL, NULL, NULL, buf, size, file);
}

static void put_line(FILE *fp, const char *s, size_t n, const char *eol)
{
    fwrite(s, 1, n, fp);
    fputs(eol, fp);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    if (!file) return 0;
    if (!app) return !key && !str; /* all null only asks to flush: nothing is cached here */
    ini f;
    size_t s0 = 0, s1 = 0, skip0 = (size_t)-1, skip1 = 0, at = (size_t)-1, ins = (size_t)-1;
    span name, val;
    int ok = 1, has = 0;
    pthread_mutex_lock(&ini_lock);
    load(file, &f);
    has = find_section(&f, app, &s0, &s1);
    if (!key) {                                        /* delete the whole section */
        if (has) { skip0 = s0; skip1 = s1; }
    } else if (has) {
        for (size_t i = s0 + 1; i < s1 && at == (size_t)-1; i++)
            if (key_of(f.lines[i], &name, &val) && same(name, key)) at = i;
        if (at != (size_t)-1 && !str) { skip0 = at; skip1 = at + 1; at = (size_t)-1; }
        else if (at == (size_t)-1 && str) {            /* new key after the section's last line */
            ins = s1;
            while (ins > s0 + 1 && trim(f.lines[ins - 1].s, f.lines[ins - 1].n).n == 0) ins--;
        }
    }
    int changed = skip0 != (size_t)-1 || (key && str);
    if (changed) {
        char *path = unix_path(file);
        FILE *fp = path ? fopen(path, "wb") : NULL;
        free(path);
        if (!fp) ok = 0;
        else {
            fwrite(f.data, 1, f.bom, fp);
            for (size_t i = 0; i <= f.count; i++) {
                if (i == ins || (i == at && at != (size_t)-1)) {
                    fputs(key, fp); fputc('=', fp); put_line(fp, str, strlen(str), f.eol);
                }
                if (i == f.count) break;
                if ((i >= skip0 && i < skip1) || i == at) continue;
                put_line(fp, f.lines[i].s, f.lines[i].n, f.eol);
            }
            if (key && str && !has) {                  /* new section at the end of the file */
                if (f.count && trim(f.lines[f.count - 1].s, f.lines[f.count - 1].n).n) fputs(f.eol, fp);
                fprintf(fp, "[%s]%s%s=%s%s", app, f.eol, key, str, f.eol);
            }
            ok = fclose(fp) == 0;
        }
    }
    unload(&f);
    pthread_mutex_unlock(&ini_lock);
    return ok;
}

void Sleep(unsigned int ms)
{
    if (!ms) { sched_yield(); return; }
    struct timespec ts = { ms / 1000, (long)(ms % 1000) * 1000000L };
    while (nanosleep(&ts, &ts) == -1 && errno == EINTR) {}
}
