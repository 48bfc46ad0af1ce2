/* Stand-in for the Windows profile API of KERNEL32.DLL (GetPrivateProfileString,
 * GetPrivateProfileInt, WritePrivateProfileString), which Common in both add-ins calls.
 * Built as a shared library and loaded into mono with LD_PRELOAD: mono sends KERNEL32.DLL to
 * __Internal, which finds these symbols. Strings arrive as UTF-8, paths with backslashes.
 * As on Windows: sections and keys match case-blind, values are trimmed, a missing file, section
 * or key gives the default, writing creates the file (not its folder). */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *path) {
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *read_all(const char *path) {
    char *name = unix_path(path), *text = NULL;
    FILE *f = fopen(name, "rb");
    free(name);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = calloc(size + 1, 1);
    fread(text, 1, size, f);
    fclose(f);
    return text;
}

/* Trims [*start, *end) of blanks. */
static void trim(const char **start, const char **end) {
    while (*start < *end && isspace((unsigned char)**start)) (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1])) (*end)--;
}

static int same(const char *a, const char *a_end, const char *b) {
    size_t n = a_end - a;
    return strlen(b) == n && strncasecmp(a, b, n) == 0;
}

/* Finds key in section of text. On success sets the trimmed value and the span of the key's
 * line; else sets *line to where a new key of the section goes (NULL: no such section). */
static int find(const char *text, const char *section, const char *key, const char **value,
                const char **value_end, const char **line, const char **line_end) {
    int in_section = 0;
    *line = NULL;
    for (const char *p = text; *p;) {
        const char *eol = strchr(p, '\n'), *next = eol ? eol + 1 : p + strlen(p);
        const char *s = p, *e = eol ? eol : next;
        trim(&s, &e);
        if (s < e && *s == '[') {
            const char *close = memchr(s, ']', e - s), *name = s + 1;
            if (!close) close = e;
            trim(&name, &close);
            in_section = same(name, close, section);
            if (in_section) *line = next;
        } else if (in_section && s < e) {
            const char *eq = memchr(s, '=', e - s), *k_end = eq ? eq : e;
            trim(&s, &k_end);
            if (eq && same(s, k_end, key)) {
                const char *v = eq + 1;
                trim(&v, &e);
                *value = v, *value_end = e, *line = p, *line_end = next;
                return 1;
            }
            *line = next;
        }
        p = next;
    }
    return 0;
}

int GetPrivateProfileString(const char *section, const char *key, const char *fallback,
                            char *buffer, int size, const char *file) {
    char *text = read_all(file);
    const char *value = fallback ? fallback : "", *value_end = value + strlen(value), *l, *le;
    if (size <= 0) { free(text); return 0; }
    if (text) find(text, section, key, &value, &value_end, &l, &le);
    int n = value_end - value;
    if (n > size - 1) n = size - 1;
    memcpy(buffer, value, n);
    buffer[n] = '\0';
    free(text);
    return n;
}

int GetPrivateProfileInt(const char *section, const char *key, int fallback, const char *file) {
    char value[64];
    if (GetPrivateProfileString(section, key, "", value, sizeof value, file) == 0) return fallback;
    return (int)strtol(value, NULL, 10);
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file) {
    char *text = read_all(file), *name = unix_path(file);
    const char *v, *ve, *line, *line_end;
    if (!text) text = calloc(1, 1);
    FILE *f = fopen(name, "wb");
    free(name);
    if (!f) { free(text); return 0; }
    if (find(text, section, key, &v, &ve, &line, &line_end)) {
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(line_end, f);
    } else if (line) {
        fwrite(text, 1, line - text, f);
        if (line > text && line[-1] != '\n') fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(line, f);
    } else {
        fputs(text, f);
        if (*text && text[strlen(text) - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    fclose(f);
    free(text);
    return 1;
}
