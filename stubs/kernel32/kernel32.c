/*
 * Stand-in for the two profile functions of kernel32, the Windows DLL these machines lack, that
 * RtdGlobal.vb declares to read and write $TaldeDex.ini. A Mono dllmap (TaldeDex.dll.config)
 * points "kernel32" at this library. Mono hands a VB Declare's strings over as UTF-8 char*, in
 * and out, and reads the returned count as characters.
 *
 * INI semantics: [section] lines, key=value lines, section and key names matched without regard
 * to case, values trimmed; a missing key gives the default; writing replaces the key's line or
 * adds it at the end of its section, adding the section at the end of the file when it is new.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = '\0';
    return s;
}

/* Reads the whole file into a NUL-terminated buffer; an absent file reads as empty. */
static char *read_all(const char *file)
{
    FILE *f = fopen(file, "rb");
    long n = 0;
    char *buf;
    if (f) { fseek(f, 0, SEEK_END); n = ftell(f); fseek(f, 0, SEEK_SET); }
    buf = calloc(1, n + 1);
    if (f) { n = (long)fread(buf, 1, n, f); buf[n] = '\0'; fclose(f); }
    return buf;
}

/* Is line (not NUL-terminated, len bytes) the header of section app? */
static int is_section(const char *line, size_t len, const char *app, int *is_header)
{
    char tmp[1024];
    char *t, *close;
    if (len >= sizeof tmp) len = sizeof tmp - 1;
    memcpy(tmp, line, len); tmp[len] = '\0';
    t = trim(tmp);
    *is_header = (*t == '[');
    if (!*is_header || !(close = strchr(t, ']'))) return 0;
    *close = '\0';
    return strcasecmp(trim(t + 1), app) == 0;
}

/* If line is "key=value" for this key, puts the trimmed value in out and returns 1. */
static int key_value(const char *line, size_t len, const char *key, char *out, size_t outsize)
{
    char tmp[1024];
    char *eq;
    if (len >= sizeof tmp) len = sizeof tmp - 1;
    memcpy(tmp, line, len); tmp[len] = '\0';
    if (!(eq = strchr(tmp, '='))) return 0;
    *eq = '\0';
    if (strcasecmp(trim(tmp), key) != 0) return 0;
    snprintf(out, outsize, "%s", trim(eq + 1));
    return 1;
}

int GetPrivateProfileStringW(const char *app, const char *key, const char *def, char *ret,
                             int size, const char *file)
{
    char *text = read_all(file), *p = text, value[1024];
    const char *found = def ? def : "";
    int in_section = 0, header, n, chars = 0;
    while (*p) {
        size_t len = strcspn(p, "\r\n");
        int matches = is_section(p, len, app, &header);
        if (header)
            in_section = matches;
        else if (in_section && key_value(p, len, key, value, sizeof value)) {
            found = value;
            break;
        }
        p += len;
        p += strspn(p, "\r\n");
    }
    if (size <= 0) { free(text); return 0; }
    /* Copy at most size - 1 bytes, ending on a whole UTF-8 character, and count characters. */
    for (n = 0; found[n] && n < size - 1; ) {
        int w = 1;
        while (((unsigned char)found[n + w] & 0xC0) == 0x80) w++;
        if (n + w > size - 1) break;
        n += w;
        chars++;
    }
    memcpy(ret, found, n);
    ret[n] = '\0';
    free(text);
    return chars;
}

int WritePrivateProfileStringW(const char *app, const char *key, const char *value, const char *file)
{
    char *text = read_all(file), *p = text, scratch[1024];
    char *section_end = NULL, *line_start = NULL, *line_end = NULL;
    int in_section = 0, header;
    FILE *f;
    while (*p) {
        size_t len = strcspn(p, "\r\n");
        char *next = p + len + strspn(p + len, "\r\n");
        int matches = is_section(p, len, app, &header);
        if (header) {
            in_section = matches;
            if (in_section) section_end = next;
        } else if (in_section) {
            if (len > 0 && strspn(p, " \t") < len) section_end = next;
            if (key_value(p, len, key, scratch, sizeof scratch)) { line_start = p; line_end = next; break; }
        }
        p = next;
    }
    if (!(f = fopen(file, "wb"))) { free(text); return 0; }
    if (line_start) {                       /* replace the key's line */
        fwrite(text, 1, line_start - text, f);
        fprintf(f, "%s=%s\n", key, value ? value : "");
        fputs(line_end, f);
    } else if (section_end) {               /* add the key at the end of its section */
        fwrite(text, 1, section_end - text, f);
        if (section_end > text && section_end[-1] != '\n') fputs("\n", f);
        fprintf(f, "%s=%s\n", key, value ? value : "");
        fputs(section_end, f);
    } else {                                /* add the section at the end of the file */
        fputs(text, f);
        if (*text && text[strlen(text) - 1] != '\n') fputs("\n", f);
        fprintf(f, "[%s]\n%s=%s\n", app, key, value ? value : "");
    }
    fclose(f);
    free(text);
    return 1;
}
