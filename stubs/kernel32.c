/*
 * Stand-in for Windows' kernel32.dll, which Mono on Linux doesn't have: the two INI functions
 * that src/MyIni.vb imports, GetPrivateProfileStringW and WritePrivateProfileStringW, working on
 * a plain text INI file (UTF-8). stubs/run builds it and preloads it. Only what MyIni calls.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef uint16_t WCHAR;

enum { BLANK, OTHER, SECTION, KEY };

/* A new UTF-8 copy of a UTF-16 string; NULL gives "". */
static char *to_utf8(const WCHAR *s)
{
    size_t n = 0;
    while (s && s[n]) n++;
    char *out = malloc(n * 3 + 1), *p = out;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c < 0x80) {
            *p++ = c;
        } else if (c < 0x800) {
            *p++ = 0xC0 | c >> 6;
            *p++ = 0x80 | (c & 0x3F);
        } else if (c < 0x10000) {
            *p++ = 0xE0 | c >> 12;
            *p++ = 0x80 | (c >> 6 & 0x3F);
            *p++ = 0x80 | (c & 0x3F);
        } else {
            *p++ = 0xF0 | c >> 18;
            *p++ = 0x80 | (c >> 12 & 0x3F);
            *p++ = 0x80 | (c >> 6 & 0x3F);
            *p++ = 0x80 | (c & 0x3F);
        }
    }
    *p = 0;
    return out;
}

/* Copies UTF-8 text as UTF-16, at most size-1 units and a terminating NUL; returns the count. */
static uint32_t copy_utf16(const unsigned char *s, WCHAR *buf, uint32_t size)
{
    uint32_t n = 0;
    if (size == 0) return 0;
    while (*s && n < size - 1) {
        uint32_t c = *s++;
        int extra = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        if (extra) c &= 0x3F >> extra;
        while (extra-- > 0 && (*s & 0xC0) == 0x80) c = c << 6 | (*s++ & 0x3F);
        if (c < 0x10000) {
            buf[n++] = c;
        } else if (n + 2 <= size - 1) {
            c -= 0x10000;
            buf[n++] = 0xD800 | c >> 10;
            buf[n++] = 0xDC00 | (c & 0x3FF);
        } else {
            break;
        }
    }
    buf[n] = 0;
    return n;
}

/* The file's path; backslashes are path separators, as on Windows. */
static char *to_path(const WCHAR *file)
{
    char *path = to_utf8(file);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return path;
}

/* The whole file as a string, or NULL when it can't be read. */
static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    rewind(f);
    char *text = malloc(n + 1);
    text[fread(text, 1, n, f)] = 0;
    fclose(f);
    return text;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = 0;
    return s;
}

/* Copies the line that starts at p into scratch and sorts it; a section gives its name, a key
 * line its key and value. Returns the line's length with its newline. */
static size_t parse_line(const char *p, char *scratch, int *kind, char **name, char **value)
{
    size_t len = strcspn(p, "\n");
    memcpy(scratch, p, len);
    scratch[len] = 0;
    char *t = trim(scratch), *mark;
    if (*t == '[' && (mark = strchr(t, ']'))) {
        *mark = 0;
        *name = trim(t + 1);
        *kind = SECTION;
    } else if (*t != ';' && (mark = strchr(t, '='))) {
        *mark = 0;
        *name = trim(t);
        *value = trim(mark + 1);
        *kind = KEY;
    } else {
        *kind = *t ? OTHER : BLANK;
    }
    return len + (p[len] == '\n');
}

uint32_t GetPrivateProfileStringW(const WCHAR *app, const WCHAR *key, const WCHAR *def,
                                  WCHAR *buf, uint32_t size, const WCHAR *file)
{
    char *section = to_utf8(app), *k = to_utf8(key), *path = to_path(file);
    char *text = read_file(path), *result = to_utf8(def), *name, *value;
    char *scratch = text ? malloc(strlen(text) + 1) : NULL;
    int kind, in_section = 0;
    for (const char *p = text; p && *p;) {
        p += parse_line(p, scratch, &kind, &name, &value);
        if (kind == SECTION) in_section = strcasecmp(name, section) == 0;
        if (in_section && kind == KEY && strcasecmp(name, k) == 0) {
            free(result);
            result = strdup(value);
            break;
        }
    }
    uint32_t n = copy_utf16((const unsigned char *)result, buf, size);
    free(section), free(k), free(path), free(text), free(result), free(scratch);
    return n;
}

int WritePrivateProfileStringW(const WCHAR *app, const WCHAR *key, const WCHAR *str, const WCHAR *file)
{
    char *section = to_utf8(app), *k = to_utf8(key), *v = to_utf8(str), *path = to_path(file);
    char *text = read_file(path), *entry, *name, *value;
    if (!text) text = calloc(1, 1);
    asprintf(&entry, "%s=%s\n", k, v);
    size_t n = strlen(text), o = 0, insert_at = 0;
    char *scratch = malloc(n + 1);
    char *out = malloc(n + strlen(section) + 2 * strlen(entry) + 8);
    int kind, in_section = 0, section_found = 0, done = 0;
    for (const char *p = text; *p;) {
        size_t len = parse_line(p, scratch, &kind, &name, &value);
        if (kind == SECTION) in_section = !section_found && strcasecmp(name, section) == 0;
        section_found |= in_section;
        if (in_section && !done && kind == KEY && strcasecmp(name, k) == 0) {
            o += sprintf(out + o, "%s", entry);
            done = 1;
        } else {
            memcpy(out + o, p, len);
            o += len;
            if (p[len - 1] != '\n') out[o++] = '\n';
        }
        if (in_section && kind != BLANK) insert_at = o;
        p += len;
    }
    if (!done && section_found) {
        memmove(out + insert_at + strlen(entry), out + insert_at, o - insert_at);
        memcpy(out + insert_at, entry, strlen(entry));
        o += strlen(entry);
    } else if (!done) {
        o += sprintf(out + o, "[%s]\n%s", section, entry);
    }
    FILE *f = fopen(path, "wb");
    int ok = f && fwrite(out, 1, o, f) == o;
    if (f) ok &= fclose(f) == 0;
    free(section), free(k), free(v), free(path), free(text), free(entry), free(scratch), free(out);
    return ok;
}
