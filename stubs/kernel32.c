/* Stand-in for the Windows profile-file API: kernel32's GetPrivateProfileStringW and
 * WritePrivateProfileStringW, for the program run under Mono on Linux. Built as
 * libkernel32.so. Mono hands the strings over as 8-bit NUL-terminated text, and "\" in a
 * file name is a path separator, as on Windows. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static FILE *open_profile(const char *file, const char *mode)
{
    char *path = strdup(file), *c;
    FILE *f;
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    f = fopen(path, mode);
    free(path);
    return f;
}

/* The whole file as one NUL-terminated buffer, or NULL where it can't be read. */
static char *read_profile(const char *file, long *len)
{
    FILE *f = open_profile(file, "rb");
    char *buf;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    rewind(f);
    buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f);
    buf[*len] = '\0';
    fclose(f);
    return buf;
}

static const char *skip_blanks(const char *s, const char *e)
{
    while (s < e && (*s == ' ' || *s == '\t'))
        s++;
    return s;
}

static const char *trim_end(const char *s, const char *e)
{
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r'))
        e--;
    return e;
}

/* Whether the text from s to e, trimmed, is name, compared without regard to case. */
static int same_name(const char *s, const char *e, const char *name)
{
    s = skip_blanks(s, e);
    e = trim_end(s, e);
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/* For the line from s to e: -1 where it heads no section, else whether it heads section. */
static int heads_section(const char *s, const char *e, const char *section)
{
    const char *close;
    s = skip_blanks(s, e);
    if (s == e || *s != '[')
        return -1;
    close = memchr(s, ']', e - s);
    return same_name(s + 1, close ? close : e, section);
}

/* Where the line from s to e sets key, the start of its value, else NULL. */
static const char *value_of(const char *s, const char *e, const char *key)
{
    const char *eq = memchr(s, '=', e - s);
    return eq && same_name(s, eq, key) ? skip_blanks(eq + 1, e) : NULL;
}

/* Finds key in section. Sets *found to the key's line (its end in *found_end), or to NULL;
 * *section_end to the end of the section's last non-blank line, or NULL without section. */
static void find_key(const char *buf, const char *section, const char *key,
                     const char **found, const char **found_end, const char **section_end)
{
    const char *s = buf, *e;
    int in_section = 0, heads;
    *found = *section_end = NULL;
    while (*s) {
        e = s + strcspn(s, "\n");
        heads = heads_section(s, e, section);
        if (heads >= 0)
            in_section = heads;
        if (in_section && skip_blanks(s, trim_end(s, e)) < trim_end(s, e))
            *section_end = *e ? e + 1 : e;
        if (in_section && heads < 0 && value_of(s, e, key)) {
            *found = s;
            *found_end = trim_end(s, e);
            return;
        }
        s = *e ? e + 1 : e;
    }
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    long len;
    char *buf = read_profile(file, &len);
    const char *value = def, *end = def + strlen(def), *line, *line_end, *section_end;
    int n = 0;
    if (buf) {
        find_key(buf, section, key, &line, &line_end, &section_end);
        if (line) {
            value = value_of(line, line_end, key);
            end = line_end;
        }
    }
    if (size > 0) {
        n = end - value < size - 1 ? (int)(end - value) : size - 1;
        memcpy(buffer, value, n);
        buffer[n] = '\0';
    }
    free(buf);
    return n;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value,
                               const char *file)
{
    long len = 0;
    char *buf = read_profile(file, &len);
    const char *text = buf ? buf : "", *line, *line_end, *section_end, *rest;
    const char *nl = strstr(text, "\r\n") ? "\r\n" : "\n";
    FILE *f;
    int ok;
    find_key(text, section, key, &line, &line_end, &section_end);
    f = open_profile(file, "wb");
    if (!f) {
        free(buf);
        return 0;
    }
    if (line) {
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s", key, value);
        rest = line_end;
    } else if (section_end) {
        fwrite(text, 1, section_end - text, f);
        fprintf(f, "%s%s=%s%s", section_end[-1] == '\n' ? "" : nl, key, value, nl);
        rest = section_end;
    } else {
        fwrite(text, 1, len, f);
        fprintf(f, "%s[%s]%s%s=%s%s", len && text[len - 1] != '\n' ? nl : "", section, nl,
                key, value, nl);
        rest = text + len;
    }
    fputs(rest, f);
    ok = fclose(f) == 0;
    free(buf);
    return ok;
}
