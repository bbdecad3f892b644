/* Stand-in for kernel32.dll, a Windows DLL that is not to be had here: the two profile functions that
   src/Module_ini.vb declares, working on a plain INI file of [section] and key=value lines.
   Built as libkernel32.so, which Mono loads for Lib "kernel32" from LD_LIBRARY_PATH. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The whole file, NUL-terminated, or NULL where it cannot be read. */
static char *load(const char *file)
{
    FILE *f = fopen(file, "rb");
    char *text;
    long n;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    text = malloc(n + 1);
    text[fread(text, 1, n, f)] = 0;
    fclose(f);
    return text;
}

static char *strip(char *s)
{
    char *e = s + strlen(s);
    while (isspace((unsigned char)*s)) s++;
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Parses a line in place: 1 with *name for "[name]", 2 with *name and *value for "name=value", else 0. */
static int parse(char *line, char **name, char **value)
{
    char *p = strip(line), *q;
    if (*p == '[' && (q = strchr(p, ']'))) {
        *q = 0;
        *name = strip(p + 1);
        return 1;
    }
    if (!(q = strchr(p, '='))) return 0;
    *q = 0;
    *name = strip(p);
    *value = strip(q + 1);
    return 2;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buffer, int size, const char *file)
{
    char *text = load(file), *rest = text, *name, *value;
    const char *found = def ? def : "";
    int in = 0, n;
    while (rest && *rest) {
        int kind = parse(strsep(&rest, "\n"), &name, &value);
        if (kind == 1) in = !strcasecmp(name, section);
        else if (kind == 2 && in && !strcasecmp(name, key)) { found = value; break; }
    }
    n = strlen(found);
    if (n > size - 1) n = size - 1;
    memcpy(buffer, found, n);
    buffer[n] = 0;
    free(text);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *text = load(file), *rest = text, *line, *copy, *name, *old;
    FILE *f = fopen(file, "w");
    int in = 0, done = 0;
    if (!f) { free(text); return 0; }
    while (rest && *rest) {
        line = strsep(&rest, "\n");
        copy = strdup(line);
        int kind = parse(copy, &name, &old);
        if (kind == 1 && in && !done) { fprintf(f, "%s=%s\n", key, value); done = 1; }
        if (kind == 1) in = !strcasecmp(name, section);
        if (kind == 2 && in && !done && !strcasecmp(name, key)) { fprintf(f, "%s=%s\n", key, value); done = 1; }
        else fprintf(f, "%s\n", line);
        free(copy);
    }
    if (!done) {
        if (!in) fprintf(f, "[%s]\n", section);
        fprintf(f, "%s=%s\n", key, value);
    }
    free(text);
    return fclose(f) == 0;
}
