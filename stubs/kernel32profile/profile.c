/* Stand-in for the two profile functions of the Windows DLL kernel32 that the main program's climate
   selection calls (011 Meteo/MeteoSynWrapper.cs: GetPrivateProfileString, WritePrivateProfileString) to
   share its settings with the MeteoSyn program: reads and writes the INI file ([section], key=value,
   names without case; a backslash in the path is a folder separator). Not on Windows. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

#define MAX_LINES 4096

static char *unix_path(const char *path)
{
    char *p = strdup(path ? path : ""), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the file into lines (without line ends); returns the count, -1 when it cannot be read. */
static int read_lines(const char *path, char **lines)
{
    FILE *f = fopen(path, "r");
    char buf[4096];
    int n = 0;
    if (!f) return -1;
    while (n < MAX_LINES && fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        lines[n++] = strdup(buf);
    }
    fclose(f);
    return n;
}

static int is_section(const char *line, const char *name)
{
    char tmp[4096], *t, *end;
    strncpy(tmp, line, sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
    t = trim(tmp);
    if (*t != '[' || !(end = strchr(t, ']'))) return 0;
    *end = 0;
    return name == NULL || strcasecmp(trim(t + 1), name) == 0;
}

/* Index of the key's line between from and to, -1 when absent. */
static int find_key(char **lines, int from, int to, const char *key)
{
    char tmp[4096], *eq;
    int i;
    for (i = from; i < to; i++) {
        strncpy(tmp, lines[i], sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
        if (!(eq = strchr(tmp, '=')) || trim(tmp)[0] == ';') continue;
        *eq = 0;
        if (strcasecmp(trim(tmp), key) == 0) return i;
    }
    return -1;
}

static int section_end(char **lines, int n, int start)
{
    int end = start + 1;
    while (end < n && !is_section(lines[end], NULL)) end++;
    return end;
}

static int find_section(char **lines, int n, const char *section)
{
    int i;
    for (i = 0; i < n; i++)
        if (is_section(lines[i], section)) return i;
    return -1;
}

static void free_lines(char **lines, int n)
{
    while (n > 0) free(lines[--n]);
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *buf, int size, const char *file)
{
    char *lines[MAX_LINES], *path = unix_path(file), value[4096];
    const char *result = def ? def : "";
    int n = read_lines(path, lines), start, line, len;
    free(path);
    if (n >= 0 && section && key && (start = find_section(lines, n, section)) >= 0
        && (line = find_key(lines, start + 1, section_end(lines, n, start), key)) >= 0) {
        char *v;
        strncpy(value, strchr(lines[line], '=') + 1, sizeof value - 1); value[sizeof value - 1] = 0;
        v = trim(value);
        len = strlen(v);
        if (len >= 2 && (v[0] == '"' || v[0] == '\'') && v[len - 1] == v[0]) { v[len - 1] = 0; v++; }
        result = v;
    }
    if (size <= 0) { free_lines(lines, n > 0 ? n : 0); return 0; }
    strncpy(buf, result, size - 1);
    buf[size - 1] = 0;
    len = strlen(buf);
    free_lines(lines, n > 0 ? n : 0);
    return len;
}

/* Sets the key (section and key added when absent); a null value removes the key, a null key the section. */
long WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    char *lines[MAX_LINES + 2], *path = unix_path(file), *slash, entry[4096];
    int n = read_lines(path, lines), start, end, line, i;
    FILE *f;
    if (n < 0) n = 0;
    if (!section) { free(path); free_lines(lines, n); return 0; }
    start = find_section(lines, n, section);
    if (key) snprintf(entry, sizeof entry, "%s=%s", key, value ? value : "");
    if (start < 0) {
        if (key && value && n < MAX_LINES) {
            snprintf(entry, sizeof entry, "[%s]", section);
            lines[n++] = strdup(entry);
            snprintf(entry, sizeof entry, "%s=%s", key, value);
            lines[n++] = strdup(entry);
        }
    } else {
        end = section_end(lines, n, start);
        if (!key) {
            for (i = start; i < end; i++) { free(lines[i]); lines[i] = NULL; }
        } else if ((line = find_key(lines, start + 1, end, key)) >= 0) {
            free(lines[line]);
            lines[line] = value ? strdup(entry) : NULL;
        } else if (value && n < MAX_LINES) {
            memmove(&lines[end + 1], &lines[end], (n - end) * sizeof(char *));
            lines[end] = strdup(entry);
            n++;
        }
    }
    if ((slash = strrchr(path, '/')) && slash != path) {
        *slash = 0;
        mkdir(path, 0777);
        *slash = '/';
    }
    f = fopen(path, "w");
    free(path);
    if (!f) { free_lines(lines, n); return 0; }
    for (i = 0; i < n; i++)
        if (lines[i]) fprintf(f, "%s\n", lines[i]);
    fclose(f);
    for (i = 0; i < n; i++) free(lines[i]);
    return 1;
}
