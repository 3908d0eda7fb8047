/* Stand-in for the Windows API functions that the manager (003_DranoRo) calls through
 * Declare statements and that can't be had on Linux: kernel32's GetPrivateProfileStringA and
 * WritePrivateProfileStringA (the manager's INI file) and user32's GetSystemMetrics (the
 * single-instance check). Built by DranoRo.vbproj with gcc into libdranoro_winapi.so next to
 * DranoRo.exe; DranoRo.exe.config maps kernel32 and user32 onto it with <dllmap>.
 * Only the calls the manager makes are covered: one section, one key, one value at a time. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAXLINES 1024
#define LINELEN 4096

/* The code builds Windows paths ("folder\BQWEBIS2007.ini"). */
static void unix_path(const char *in, char *out, size_t n)
{
    size_t i;
    for (i = 0; in[i] && i < n - 1; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static void trim(char *s)
{
    char *p = s, *e;
    while (*p == ' ' || *p == '\t') p++;
    memmove(s, p, strlen(p) + 1);
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
}

static int read_lines(const char *file, char lines[][LINELEN])
{
    char path[LINELEN];
    FILE *f;
    int n = 0;
    unix_path(file, path, sizeof path);
    f = fopen(path, "r");
    if (!f) return 0;
    while (n < MAXLINES && fgets(lines[n], LINELEN, f)) {
        lines[n][strcspn(lines[n], "\r\n")] = 0;
        n++;
    }
    fclose(f);
    return n;
}

/* "[name]" -> 1 when it names section app (case-insensitive, like Windows). */
static int is_section(const char *line, const char *app, int *any)
{
    char s[LINELEN];
    strcpy(s, line);
    trim(s);
    *any = s[0] == '[';
    if (!*any) return 0;
    s[strcspn(s, "]")] = 0;
    return strcasecmp(s + 1, app) == 0;
}

/* "key=value" -> 1 when the key is key; *value points into buf. */
static int is_key(const char *line, const char *key, char *buf, char **value)
{
    char *eq;
    strcpy(buf, line);
    eq = strchr(buf, '=');
    if (!eq) return 0;
    *eq = 0;
    trim(buf);
    *value = eq + 1;
    trim(*value);
    return strcasecmp(buf, key) == 0;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    static char lines[MAXLINES][LINELEN];
    char buf[LINELEN], *value;
    const char *found = def ? def : "";
    int n = read_lines(file, lines), i, in = 0, any;
    for (i = 0; i < n; i++) {
        int sec = is_section(lines[i], app, &any);
        if (any) { in = sec; continue; }
        if (in && is_key(lines[i], key, buf, &value)) { found = value; break; }
    }
    if (size <= 0) return 0;
    strncpy(ret, found, size - 1);
    ret[size - 1] = 0;
    return (int)strlen(ret);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *val, const char *file)
{
    static char lines[MAXLINES][LINELEN];
    char buf[LINELEN], path[LINELEN], *value;
    int n = read_lines(file, lines), i, in = 0, any, sec_line = -1, done = 0;
    FILE *f;
    unix_path(file, path, sizeof path);
    f = fopen(path, "w");
    if (!f) return 0;
    for (i = 0; i < n; i++) {
        int sec = is_section(lines[i], app, &any);
        if (any) {
            if (in && !done) { fprintf(f, "%s=%s\n", key, val ? val : ""); done = 1; }
            in = sec;
            if (in) sec_line = i;
        } else if (in && !done && is_key(lines[i], key, buf, &value)) {
            fprintf(f, "%s=%s\n", key, val ? val : "");
            done = 1;
            continue;
        }
        fprintf(f, "%s\n", lines[i]);
    }
    if (!done) {
        if (sec_line < 0) fprintf(f, "[%s]\n", app);
        fprintf(f, "%s=%s\n", key, val ? val : "");
    }
    fclose(f);
    return 1;
}

/* The manager declares the result As Long (64 bits); 0: not a remote session. */
long GetSystemMetrics(int index)
{
    (void)index;
    return 0;
}
