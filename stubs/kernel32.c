/*
 * Stand-in for Windows' kernel32 (a Windows DLL that is not here): the two INI functions that
 * FennoVik's clsIni declares, built as libkernel32.so and placed beside the FennoVik assembly,
 * where Mono looks for "kernel32". They read and write real INI files: "[section]" lines and
 * "key=value" lines, names compared without case.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAXLINES 4096
#define MAXLEN 1024

static char *trim(char *s)
{
    while (isspace((unsigned char)*s))
        s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = 0;
    return s;
}

/* Reads the file into lines; returns the count, or -1 when it is missing. */
static int load(const char *file, char lines[][MAXLEN])
{
    FILE *f = fopen(file, "r");
    if (!f)
        return -1;
    int n = 0;
    while (n < MAXLINES && fgets(lines[n], MAXLEN, f)) {
        lines[n][strcspn(lines[n], "\r\n")] = 0;
        n++;
    }
    fclose(f);
    return n;
}

static int is_section(const char *line, const char *section)
{
    char buf[MAXLEN];
    strcpy(buf, line);
    char *s = trim(buf);
    size_t l = strlen(s);
    if (l < 2 || s[0] != '[' || s[l - 1] != ']')
        return 0;
    s[l - 1] = 0;
    return section == NULL || strcasecmp(trim(s + 1), section) == 0;
}

/* Returns the value of the line when it holds the key, else NULL. */
static char *key_value(char *line, const char *key)
{
    char *eq = strchr(line, '=');
    if (!eq)
        return NULL;
    char name[MAXLEN];
    memcpy(name, line, eq - line);
    name[eq - line] = 0;
    return strcasecmp(trim(name), key) == 0 ? trim(eq + 1) : NULL;
}

static char (*lines)[MAXLEN];

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt, char *ret, int size, const char *file)
{
    const char *val = deflt ? deflt : "";
    char *found = NULL;
    if (!lines)
        lines = malloc(sizeof(char[MAXLINES][MAXLEN]));
    int n = section && key && file ? load(file, lines) : -1;
    int in = 0;
    for (int i = 0; i < n && !found; i++) {
        if (is_section(lines[i], NULL))
            in = is_section(lines[i], section);
        else if (in)
            found = key_value(lines[i], key);
    }
    if (found)
        val = found;
    if (size <= 0)
        return 0;
    int l = (int)strlen(val);
    if (l > size - 1)
        l = size - 1;
    memcpy(ret, val, l);
    ret[l] = 0;
    return l;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    if (!section && !key && !value)
        return 1; /* only a flush: every write below goes to the file at once */
    if (!section || !key || !value || !file)
        return 0;
    if (!lines)
        lines = malloc(sizeof(char[MAXLINES][MAXLEN]));
    int n = load(file, lines);
    if (n < 0)
        n = 0;
    int in = 0, last = -1, done = 0;
    for (int i = 0; i < n && !done; i++) {
        if (is_section(lines[i], NULL)) {
            if (in)
                break;
            in = is_section(lines[i], section);
            if (in)
                last = i;
        } else if (in) {
            char copy[MAXLEN];
            strcpy(copy, lines[i]);
            if (key_value(copy, key)) {
                snprintf(lines[i], MAXLEN, "%s=%s", key, value);
                done = 1;
            } else if (*trim(copy))
                last = i;
        }
    }
    if (!done) {
        if (n + 2 > MAXLINES)
            return 0;
        if (last < 0) {
            snprintf(lines[n++], MAXLEN, "[%s]", section);
            last = n - 1;
        }
        memmove(lines[last + 2], lines[last + 1], (size_t)(n - last - 1) * MAXLEN);
        snprintf(lines[last + 1], MAXLEN, "%s=%s", key, value);
        n++;
    }
    FILE *f = fopen(file, "w");
    if (!f)
        return 0;
    for (int i = 0; i < n; i++)
        fprintf(f, "%s\r\n", lines[i]);
    fclose(f);
    return 1;
}
