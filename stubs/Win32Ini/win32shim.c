/*
 * Stand-in for Windows' kernel32 profile (INI) functions and user32's FindWindow/SendMessage, for
 * the project's DllImports under Mono on Linux. The assemblies that declare those imports map
 * "kernel32" and "user32" to this library with <dllmap> in their .dll.config files.
 *
 * INI: Win32 rules. Sections and keys match without regard to case; a missing key gives the
 * default; a NULL key lists the section's keys, a NULL section lists the sections (each string
 * ends in NUL, the list in two); a NULL value deletes the key, a NULL key the section. Backslashes
 * in file names are read as slashes.
 *
 * Windows: a "window" of class C is a program listening on the Unix socket <dir>/C, where <dir> is
 * $WIN32SHIM_WINDOWS or /tmp/win32shim-<uid>. FindWindow gives a handle when a program listens
 * there; SendMessage sends it {msg, wParam, dwData, cbData} as four 32-bit integers, then the
 * WM_COPYDATA bytes, and returns the 32-bit answer.
 */
#include <ctype.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <sys/un.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

/* ---------------------------------------------------------------- INI files */

typedef struct { char **line; int count; } Lines;

static char *map_path(const char *name)
{
    char *path = strdup(name), *c;
    for (c = path; *c; c++) if (*c == '\\') *c = '/';
    return path;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = 0;
    return s;
}

static int is_blank(const char *s)
{
    while (isspace((unsigned char)*s)) s++;
    return !*s;
}

static Lines read_lines(const char *file)
{
    Lines l = { NULL, 0 };
    char *path = map_path(file), *text, *p;
    FILE *f = fopen(path, "rb");
    long size;
    free(path);
    if (!f) return l;
    fseek(f, 0, SEEK_END); size = ftell(f); fseek(f, 0, SEEK_SET);
    text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    text[size] = 0;
    fclose(f);
    for (p = text; *p; ) {
        char *eol = strchr(p, '\n'), *line;
        size_t len = eol ? (size_t)(eol - p) : strlen(p);
        line = strndup(p, len);
        if (len && line[len - 1] == '\r') line[len - 1] = 0;
        l.line = realloc(l.line, sizeof(char *) * (l.count + 1));
        l.line[l.count++] = line;
        p += len + (eol ? 1 : 0);
    }
    free(text);
    return l;
}

static void free_lines(Lines *l)
{
    int i;
    for (i = 0; i < l->count; i++) free(l->line[i]);
    free(l->line);
}

/* Section name of a header line into buf, or 0 when the line is no header. */
static int section_of(const char *line, char *buf, size_t size)
{
    char tmp[1024], *t, *close;
    snprintf(tmp, sizeof tmp, "%s", line);
    t = trim(tmp);
    if (*t != '[') return 0;
    close = strchr(t, ']');
    if (close) *close = 0;
    snprintf(buf, size, "%s", trim(t + 1));
    return 1;
}

/* Key name of an entry line into buf, its value (or NULL) into *value; 0 for blanks and comments. */
static int key_of(const char *line, char *buf, size_t size, const char **value)
{
    char tmp[1024], *t, *eq;
    const char *v;
    snprintf(tmp, sizeof tmp, "%s", line);
    t = trim(tmp);
    if (!*t || *t == ';' || *t == '[') return 0;
    eq = strchr(t, '=');
    if (eq) *eq = 0;
    snprintf(buf, size, "%s", trim(t));
    if (value) {
        v = NULL;
        if (eq) { v = strchr(line, '=') + 1; while (isspace((unsigned char)*v)) v++; }
        *value = v;
    }
    return 1;
}

/* First line of the section's header, or -1; *end is the index after its last line. */
static int find_section(const Lines *l, const char *section, int *end)
{
    char name[1024];
    int i, start = -1;
    for (i = 0; i < l->count; i++) {
        if (!section_of(l->line[i], name, sizeof name)) continue;
        if (start >= 0) break;
        if (!strcasecmp(name, section)) start = i;
    }
    *end = i;
    return start;
}

static int find_key(const Lines *l, int start, int end, const char *key, const char **value)
{
    char name[1024];
    int i;
    for (i = start + 1; i < end; i++)
        if (key_of(l->line[i], name, sizeof name, value) && !strcasecmp(name, key)) return i;
    return -1;
}

/* Copies the strings into buf as a list ending in two NULs; cut lists return size - 2. */
static int copy_list(char *buf, int size, char **item, int n)
{
    int pos = 0, i;
    if (!buf || size <= 0) return 0;
    if (size == 1) { buf[0] = 0; return 0; }
    for (i = 0; i < n; i++) {
        int len = (int)strlen(item[i]);
        if (pos + len + 2 > size) {
            int room = size - 2 - pos;
            if (room > 0) { memcpy(buf + pos, item[i], room); pos += room; }
            buf[size - 2] = 0; buf[size - 1] = 0;
            return size - 2;
        }
        memcpy(buf + pos, item[i], len);
        pos += len;
        buf[pos++] = 0;
    }
    buf[pos] = 0;
    if (pos == 0) buf[1] = 0;
    return pos;
}

static int copy_string(char *buf, int size, const char *s)
{
    int len = (int)strlen(s);
    if (!buf || size <= 0) return 0;
    if (len > size - 1) len = size - 1;
    memcpy(buf, s, len);
    buf[len] = 0;
    return len;
}

static int list_and_free(char *buf, int size, char **item, int n)
{
    int r = copy_list(buf, size, item, n), i;
    for (i = 0; i < n; i++) free(item[i]);
    free(item);
    return r;
}

EXPORT int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                    char *buf, int size, const char *file)
{
    Lines l = read_lines(file);
    char name[1024], **item = NULL;
    const char *value;
    int n = 0, i, start, end, r;

    if (!section) {
        for (i = 0; i < l.count; i++)
            if (section_of(l.line[i], name, sizeof name)) {
                item = realloc(item, sizeof(char *) * (n + 1));
                item[n++] = strdup(name);
            }
        free_lines(&l);
        return list_and_free(buf, size, item, n);
    }
    start = find_section(&l, section, &end);
    if (!key) {
        for (i = start + 1; start >= 0 && i < end; i++)
            if (key_of(l.line[i], name, sizeof name, NULL)) {
                item = realloc(item, sizeof(char *) * (n + 1));
                item[n++] = strdup(name);
            }
        free_lines(&l);
        return list_and_free(buf, size, item, n);
    }
    if (start >= 0 && find_key(&l, start, end, key, &value) >= 0 && value) {
        char *v = strdup(value), *t = trim(v);
        size_t len = strlen(t);
        if (len >= 2 && (t[0] == '"' || t[0] == '\'') && t[len - 1] == t[0]) { t[len - 1] = 0; t++; }
        r = copy_string(buf, size, t);
        free(v);
    } else {
        char *d = strdup(def ? def : ""), *e = d + strlen(d);
        while (e > d && isspace((unsigned char)e[-1])) *--e = 0;
        r = copy_string(buf, size, d);
        free(d);
    }
    free_lines(&l);
    return r;
}

EXPORT int GetPrivateProfileSectionA(const char *section, char *buf, int size, const char *file)
{
    Lines l = read_lines(file);
    char name[1024], **item = NULL;
    const char *value;
    int n = 0, i, start, end;

    start = find_section(&l, section ? section : "", &end);
    for (i = start + 1; start >= 0 && i < end; i++)
        if (key_of(l.line[i], name, sizeof name, &value)) {
            char *v = strdup(value ? value : ""), *t = trim(v);
            size_t len = strlen(name) + strlen(t) + 2;
            char *entry = malloc(len);
            if (value) snprintf(entry, len, "%s=%s", name, t); else snprintf(entry, len, "%s", name);
            free(v);
            item = realloc(item, sizeof(char *) * (n + 1));
            item[n++] = entry;
        }
    free_lines(&l);
    return list_and_free(buf, size, item, n);
}

EXPORT int GetPrivateProfileSectionNamesA(char *buf, int size, const char *file)
{
    return GetPrivateProfileStringA(NULL, NULL, NULL, buf, size, file);
}

EXPORT int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                                      const char *file)
{
    Lines l;
    int start, end, at, i, ok, changed = 1;
    char *path, *entry = NULL;
    FILE *f;

    if (!section) return 0;
    l = read_lines(file);
    start = find_section(&l, section, &end);
    if (!key) {                                  /* delete the section */
        changed = start >= 0;
        if (start >= 0) {
            for (i = start; i < end; i++) free(l.line[i]);
            memmove(l.line + start, l.line + end, sizeof(char *) * (l.count - end));
            l.count -= end - start;
        }
    } else {
        at = start >= 0 ? find_key(&l, start, end, key, NULL) : -1;
        if (value) {
            size_t len = strlen(key) + strlen(value) + 2;
            entry = malloc(len);
            snprintf(entry, len, "%s=%s", key, value);
        }
        if (at >= 0 && entry) {                  /* replace the value; the key keeps its spelling */
            char name[1024];
            size_t len;
            key_of(l.line[at], name, sizeof name, NULL);
            len = strlen(name) + strlen(value) + 2;
            free(entry);
            entry = malloc(len);
            snprintf(entry, len, "%s=%s", name, value);
            free(l.line[at]);
            l.line[at] = entry;
        } else if (at >= 0) {                    /* delete the key */
            free(l.line[at]);
            memmove(l.line + at, l.line + at + 1, sizeof(char *) * (l.count - at - 1));
            l.count--;
        } else if (!entry) {                     /* nothing to delete */
            changed = 0;
        } else {                                 /* add the entry, and the section if needed */
            l.line = realloc(l.line, sizeof(char *) * (l.count + 2));
            if (start < 0) {
                size_t len = strlen(section) + 3;
                char *header = malloc(len);
                snprintf(header, len, "[%s]", section);
                l.line[l.count++] = header;
                l.line[l.count++] = entry;
            } else {
                at = end;
                while (at > start + 1 && is_blank(l.line[at - 1])) at--;
                memmove(l.line + at + 1, l.line + at, sizeof(char *) * (l.count - at));
                l.line[at] = entry;
                l.count++;
            }
        }
    }
    if (!changed) { free_lines(&l); return 1; }
    path = map_path(file);
    f = fopen(path, "wb");
    free(path);
    ok = f != NULL;
    for (i = 0; i < l.count; i++) {
        if (f) fprintf(f, "%s\r\n", l.line[i]);
    }
    if (f) ok = fclose(f) == 0;
    free_lines(&l);
    return ok;
}

/* The plain names are what Declare Auto and the aliases without A/W look up. */
EXPORT int GetPrivateProfileString(const char *s, const char *k, const char *d, char *b, int n, const char *f)
{ return GetPrivateProfileStringA(s, k, d, b, n, f); }
EXPORT int WritePrivateProfileString(const char *s, const char *k, const char *v, const char *f)
{ return WritePrivateProfileStringA(s, k, v, f); }

/* ---------------------------------------------------------------- windows */

#define WM_COPYDATA 0x4A
#define MAX_WINDOWS 64
#define FIRST_HANDLE 0x10000

/* The callers declare COPYDATASTRUCT with a 32-bit dwData (code written for 32-bit Windows). */
typedef struct { int32_t dwData; int32_t cbData; void *lpData; } COPYDATASTRUCT;

static char *window_path[MAX_WINDOWS];
static pthread_mutex_t window_lock = PTHREAD_MUTEX_INITIALIZER;

static int connect_window(const char *path)
{
    struct sockaddr_un addr;
    int fd = socket(AF_UNIX, SOCK_STREAM, 0);
    if (fd < 0) return -1;
    memset(&addr, 0, sizeof addr);
    addr.sun_family = AF_UNIX;
    snprintf(addr.sun_path, sizeof addr.sun_path, "%s", path);
    if (connect(fd, (struct sockaddr *)&addr, sizeof addr) < 0) { close(fd); return -1; }
    return fd;
}

static int send_all(int fd, const void *data, size_t len)
{
    const char *p = data;
    while (len) {
        ssize_t n = write(fd, p, len);
        if (n <= 0) return 0;
        p += n; len -= n;
    }
    return 1;
}

EXPORT void *FindWindowA(const char *class_name, const char *window_name)
{
    char path[512];
    const char *dir = getenv("WIN32SHIM_WINDOWS");
    char fallback[64];
    int fd, i, free_slot = -1;
    (void)window_name;                           /* windows are found by class alone */
    if (!class_name) return NULL;
    if (!dir || !*dir) { snprintf(fallback, sizeof fallback, "/tmp/win32shim-%u", (unsigned)getuid()); dir = fallback; }
    snprintf(path, sizeof path, "%s/%s", dir, class_name);
    fd = connect_window(path);
    if (fd < 0) return NULL;
    close(fd);
    pthread_mutex_lock(&window_lock);
    for (i = 0; i < MAX_WINDOWS; i++) {
        if (window_path[i] && !strcmp(window_path[i], path)) break;
        if (!window_path[i] && free_slot < 0) free_slot = i;
    }
    if (i == MAX_WINDOWS && free_slot >= 0) { window_path[free_slot] = strdup(path); i = free_slot; }
    pthread_mutex_unlock(&window_lock);
    return i < MAX_WINDOWS ? (void *)(intptr_t)(FIRST_HANDLE + i) : NULL;
}

EXPORT long SendMessageA(void *hwnd, unsigned int msg, unsigned int wparam, void *lparam)
{
    intptr_t index = (intptr_t)hwnd - FIRST_HANDLE;
    int32_t header[4] = { (int32_t)msg, (int32_t)wparam, 0, 0 }, answer = 0;
    const COPYDATASTRUCT *cds = lparam;
    char path[512];
    int fd;

    if (index < 0 || index >= MAX_WINDOWS) return 0;
    pthread_mutex_lock(&window_lock);
    path[0] = 0;
    if (window_path[index]) snprintf(path, sizeof path, "%s", window_path[index]);
    pthread_mutex_unlock(&window_lock);
    if (!path[0] || (fd = connect_window(path)) < 0) return 0;
    if (msg == WM_COPYDATA && cds) { header[2] = cds->dwData; header[3] = cds->cbData > 0 ? cds->cbData : 0; }
    if (send_all(fd, header, sizeof header) && (!header[3] || send_all(fd, cds->lpData, header[3]))) {
        char *p = (char *)&answer;
        size_t got = 0;
        ssize_t n;
        while (got < sizeof answer && (n = read(fd, p + got, sizeof answer - got)) > 0) got += n;
        if (got < sizeof answer) answer = 0;
    }
    close(fd);
    return answer;
}

EXPORT void *FindWindow(const char *c, const char *w) { return FindWindowA(c, w); }
EXPORT long SendMessage(void *h, unsigned int m, unsigned int w, void *l) { return SendMessageA(h, m, w, l); }
