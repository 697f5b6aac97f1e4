/*
 * Stand-in for the two Windows kernel32 profile functions that WordConnect's Config class declares
 * (GetPrivateProfileStringA, WritePrivateProfileStringA). Mono sends the calls here through the
 * dllmap in WordConnect.dll.config. INI layout: "[Section]" lines and "Key=Value" lines; sections
 * and keys match without regard to case; backslashes in the file name are path separators.
 * Mono hands "Ansi" strings over as UTF-8, so the length returned counts characters, not bytes, as
 * a caller that cuts the buffer at that length expects.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static char *read_file(const char *path)
{
    char *p = unix_path(path), *buf = NULL;
    FILE *f = fopen(p, "rb");
    long n;
    free(p);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    buf[n] = 0;
    fclose(f);
    return buf;
}

/* Trims the blanks around s[0..len) and returns the start; *len gets the trimmed length. */
static const char *trim(const char *s, size_t *len)
{
    while (*len && isspace((unsigned char)*s)) { s++; (*len)--; }
    while (*len && isspace((unsigned char)s[*len - 1])) (*len)--;
    return s;
}

static int same(const char *s, size_t len, const char *name)
{
    return strlen(name) == len && strncasecmp(s, name, len) == 0;
}

/*
 * Finds the key's line in the section. Returns the offset of the line in text or -1, with the
 * value's offset and length, and the offset where the section ends (or -1 without the section).
 */
static long find_key(const char *text, const char *section, const char *key,
                     long *value, size_t *value_len, long *section_end)
{
    const char *line = text;
    int in_section = 0;
    *section_end = -1;
    while (*line) {
        const char *eol = strchr(line, '\n');
        size_t len = eol ? (size_t)(eol - line) : strlen(line);
        const char *s = trim(line, &len);
        const char *next = eol ? eol + 1 : line + strlen(line);
        if (len && *s == '[') {
            const char *close = memchr(s, ']', len);
            size_t name_len = close ? (size_t)(close - s - 1) : len - 1;
            const char *name = trim(s + 1, &name_len);
            if (in_section)
                return -1;
            in_section = same(name, name_len, section);
            if (in_section)
                *section_end = next - text;
        } else if (in_section) {
            const char *eq = memchr(s, '=', len);
            if (eq) {
                size_t key_len = eq - s, val_len = len - key_len - 1;
                const char *k = trim(s, &key_len);
                const char *v = trim(eq + 1, &val_len);
                if (same(k, key_len, key)) {
                    *value = v - text;
                    *value_len = val_len;
                    return line - text;
                }
            }
            if (len)
                *section_end = next - text;
        }
        line = next;
    }
    return -1;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    char *text = read_file(file);
    const char *src = def ? def : "";
    size_t len = strlen(src);
    long value, section_end;
    size_t value_len, i;
    int chars = 0;
    if (text && find_key(text, section, key, &value, &value_len, &section_end) >= 0) {
        src = text + value;
        len = value_len;
    }
    if (size <= 0) {
        free(text);
        return 0;
    }
    if (len > (size_t)size - 1) {
        len = size - 1;
        while (len && ((unsigned char)src[len] & 0xC0) == 0x80)
            len--;
    }
    memcpy(buffer, src, len);
    buffer[len] = 0;
    free(text);
    for (i = 0; i < len; i++)
        if (((unsigned char)buffer[i] & 0xC0) != 0x80)
            chars++;
    return chars;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *text = read_file(file), *path;
    long line, value_at, section_end;
    size_t value_len;
    FILE *f;
    if (!text)
        text = strdup("");
    path = unix_path(file);
    f = fopen(path, "wb");
    free(path);
    if (!f) {
        free(text);
        return 0;
    }
    line = find_key(text, section, key, &value_at, &value_len, &section_end);
    if (line >= 0) {
        fwrite(text, 1, value_at, f);
        fputs(value, f);
        fputs(text + value_at + value_len, f);
    } else if (section_end >= 0) {
        fwrite(text, 1, section_end, f);
        if (section_end > 0 && text[section_end - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(text + section_end, f);
    } else {
        fputs(text, f);
        if (*text && text[strlen(text) - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    fclose(f);
    free(text);
    return 1;
}
