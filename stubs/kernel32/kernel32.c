/* Stand-in for the two INI calls of Windows' kernel32.dll that modIni.vb declares:
 * GetPrivateProfileStringW and WritePrivateProfileStringW, reading and writing real INI files.
 * Built as libkernel32.so; Mono finds it through LD_LIBRARY_PATH.
 * Mono passes the strings of modIni's Declare (ByVal String, so VB's by-reference strings) as
 * 8-bit text, the return buffer too, and reads that back: all text here is UTF-8.
 * Backslashes in paths are turned into slashes. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *path_of(const char *w)
{
    char *s = w ? strdup(w) : NULL;
    for (char *p = s; p && *p; p++) if (*p == '\\') *p = '/';
    return s;
}

/* Trims white space at both ends, in place */
static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* The file as lines (line ends dropped); returns the count, -1 when it can't be read */
static int read_lines(const char *file, char ***out)
{
    FILE *f = fopen(file, "rb");
    if (!f) return -1;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    char *text = malloc(size + 1);
    size = fread(text, 1, size, f);
    text[size] = 0;
    fclose(f);
    char **lines = NULL;
    int n = 0;
    char *p = text;
    if (size >= 3 && memcmp(p, "\xEF\xBB\xBF", 3) == 0) p += 3;
    while (*p) {
        char *e = strchr(p, '\n');
        size_t len = e ? (size_t)(e - p) : strlen(p);
        lines = realloc(lines, sizeof(char *) * (n + 1));
        lines[n] = strndup(p, len && p[len - 1] == '\r' ? len - 1 : len);
        n++;
        p += len + (e ? 1 : 0);
    }
    free(text);
    *out = lines;
    return n;
}

/* Is this line the header of the section? */
static int is_section(const char *line, const char *section)
{
    char *copy = strdup(line), *t = trim(copy);
    size_t len = strlen(t);
    int yes = 0;
    if (len >= 2 && t[0] == '[' && t[len - 1] == ']') {
        t[len - 1] = 0;
        yes = strcasecmp(trim(t + 1), section) == 0;
    }
    free(copy);
    return yes;
}

static int is_header(const char *line)
{
    while (isspace((unsigned char)*line)) line++;
    return *line == '[';
}

/* The value of "key=value" when the line holds that key, else NULL (a new string) */
static char *value_of(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    if (!eq) return NULL;
    char *name = strndup(line, eq - line);
    int match = strcasecmp(trim(name), key) == 0;
    free(name);
    if (!match) return NULL;
    char *copy = strdup(eq + 1), *v = strdup(trim(copy));
    free(copy);
    return v;
}

static void free_lines(char **lines, int n)
{
    for (int i = 0; i < n; i++) free(lines[i]);
    free(lines);
}

/* Copies the value of [section] key into the buffer, or the default when the file, section or
 * key is missing; returns the characters copied, without the closing null. */
int GetPrivateProfileStringW(const char *section, const char *key, const char *deflt,
                             char *buffer, int size, const char *wfile)
{
    char *file = path_of(wfile);
    char *found = NULL, **lines = NULL;
    int n = (section && key && file) ? read_lines(file, &lines) : -1, inside = 0;
    for (int i = 0; i < n && !found; i++) {
        if (is_header(lines[i])) inside = is_section(lines[i], section);
        else if (inside) found = value_of(lines[i], key);
    }
    if (n > 0) free_lines(lines, n);
    int bytes = 0, chars = 0;
    if (buffer && size > 0) {
        const char *v = found ? found : deflt ? deflt : "";
        bytes = strlen(v);
        if (bytes > size - 1) bytes = size - 1;
        while (bytes > 0 && ((unsigned char)v[bytes] & 0xC0) == 0x80) bytes--;  /* whole characters only */
        memcpy(buffer, v, bytes);
        buffer[bytes] = 0;
        for (int i = 0; i < bytes; i++) if (((unsigned char)v[i] & 0xC0) != 0x80) chars++;
    }
    free(found); free(file);
    return chars;
}

/* Sets [section] key=value, adding the key, the section or the file when missing; returns 0 when
 * the file can't be written. */
int WritePrivateProfileStringW(const char *section, const char *key, const char *value,
                               const char *wfile)
{
    char *file = path_of(wfile);
    int ok = 0;
    if (section && key && file) {
        char **lines = NULL;
        int n = read_lines(file, &lines), inside = 0, at = -1, last = -1, set = -1;
        if (n < 0) n = 0;
        for (int i = 0; i < n; i++) {
            if (is_header(lines[i])) {
                inside = is_section(lines[i], section);
                if (inside && at < 0) at = last = i;
            } else if (inside) {
                char *v = value_of(lines[i], key);
                if (v && set < 0) set = i;
                free(v);
                char *c = strdup(lines[i]);
                if (*trim(c)) last = i;  /* a new key goes after the section's last line that isn't blank */
                free(c);
            }
        }
        FILE *f = fopen(file, "wb");
        if (f) {
            for (int i = 0; i < n; i++) {
                if (i == set) fprintf(f, "%s=%s\r\n", key, value ? value : "");
                else fprintf(f, "%s\r\n", lines[i]);
                if (set < 0 && i == last) fprintf(f, "%s=%s\r\n", key, value ? value : "");
            }
            if (at < 0) fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value ? value : "");
            ok = fclose(f) == 0;
        }
        if (n > 0) free_lines(lines, n);
    }
    free(file);
    return ok;
}
