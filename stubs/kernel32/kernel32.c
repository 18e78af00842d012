/*
 * Stand-in for the two profile (INI file) functions of Windows' kernel32 that the program
 * declares: GetPrivateProfileStringA and WritePrivateProfileStringA. Mono loads this library,
 * built as libkernel32.so next to the program, for Lib "kernel32". It reads and writes a real
 * INI file; section and key names match without regard to case, and the file name may use
 * backslashes as on Windows.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char **lines; int count; } Profile;

static char *unix_path(const char *name)
{
    char *p = strdup(name), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

static void load(const char *file, Profile *pr)
{
    char buf[4096], *path = unix_path(file);
    FILE *f = fopen(path, "r");
    pr->lines = NULL;
    pr->count = 0;
    free(path);
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = '\0';
        pr->lines = realloc(pr->lines, sizeof(char *) * (pr->count + 1));
        pr->lines[pr->count++] = strdup(buf);
    }
    fclose(f);
}

static void release(Profile *pr)
{
    int i;
    for (i = 0; i < pr->count; i++) free(pr->lines[i]);
    free(pr->lines);
}

/* The section's name when line i is a section header, else NULL (copied into out). */
static const char *section_of(const char *line, char *out, size_t size)
{
    const char *s = line, *close;
    while (isspace((unsigned char)*s)) s++;
    if (*s != '[' || !(close = strchr(s, ']'))) return NULL;
    snprintf(out, size, "%.*s", (int)(close - s - 1), s + 1);
    return trim(out);
}

/* The key of line i when it holds key=value, else NULL (copied into out). */
static const char *key_of(const char *line, char *out, size_t size)
{
    const char *eq = strchr(line, '=');
    if (!eq || line[strspn(line, " \t")] == ';') return NULL;
    snprintf(out, size, "%.*s", (int)(eq - line), line);
    return trim(out);
}

/* Index of the section header, or -1. */
static int find_section(Profile *pr, const char *app)
{
    char name[1024];
    int i;
    for (i = 0; i < pr->count; i++) {
        const char *s = section_of(pr->lines[i], name, sizeof name);
        if (s && strcasecmp(s, app) == 0) return i;
    }
    return -1;
}

/* Index of the key line within the section starting at sec, or -1; *end gets the section's end. */
static int find_key(Profile *pr, int sec, const char *key, int *end)
{
    char name[1024];
    int i, found = -1;
    for (i = sec + 1; i < pr->count && !section_of(pr->lines[i], name, sizeof name); i++) {
        const char *k = key_of(pr->lines[i], name, sizeof name);
        if (found < 0 && k && strcasecmp(k, key) == 0) found = i;
    }
    *end = i;
    return found;
}

/* Copies a list of names, each ending in NUL, the list ending in a second NUL. */
static unsigned int copy_list(char **names, int n, char *out, unsigned int size)
{
    unsigned int used = 0;
    int i;
    if (size < 2) { if (size) out[0] = '\0'; return 0; }
    for (i = 0; i < n; i++) {
        size_t len = strlen(names[i]);
        if (used + len + 1 > size - 1) {
            size_t room = size - 2 - used;
            memcpy(out + used, names[i], room);
            out[size - 2] = out[size - 1] = '\0';
            return size - 2;
        }
        memcpy(out + used, names[i], len + 1);
        used += len + 1;
    }
    out[used] = '\0';
    return used;
}

static unsigned int copy_value(const char *value, char *out, unsigned int size)
{
    size_t len = strlen(value);
    if (size == 0) return 0;
    if (len > size - 1) len = size - 1;
    memcpy(out, value, len);
    out[len] = '\0';
    return (unsigned int)len;
}

unsigned int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                      char *out, unsigned int size, const char *file)
{
    Profile pr;
    char name[1024], value[4096], *names[1024];
    unsigned int result;
    int sec, end, i, n = 0;

    load(file, &pr);
    if (!app) {
        for (i = 0; i < pr.count && n < 1024; i++)
            if (section_of(pr.lines[i], name, sizeof name)) names[n++] = strdup(name);
        result = copy_list(names, n, out, size);
    } else if ((sec = find_section(&pr, app)) >= 0 && !key) {
        find_key(&pr, sec, "", &end);
        for (i = sec + 1; i < end && n < 1024; i++)
            if (key_of(pr.lines[i], name, sizeof name)) names[n++] = strdup(name);
        result = copy_list(names, n, out, size);
    } else if (sec >= 0 && (i = find_key(&pr, sec, key, &end)) >= 0) {
        char *v;
        snprintf(value, sizeof value, "%s", strchr(pr.lines[i], '=') + 1);
        v = trim(value);
        size_t len = strlen(v);
        if (len >= 2 && (v[0] == '"' || v[0] == '\'') && v[len - 1] == v[0]) {
            v[len - 1] = '\0';
            v++;
        }
        result = copy_value(v, out, size);
    } else {
        /* A missing key or section gives the default, less its trailing blanks. */
        snprintf(value, sizeof value, "%s", def ? def : "");
        for (i = (int)strlen(value); i > 0 && value[i - 1] == ' '; i--) value[i - 1] = '\0';
        result = copy_value(value, out, size);
    }
    while (n > 0) free(names[--n]);
    release(&pr);
    return result;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *string, const char *file)
{
    Profile pr;
    char *path, line[4096];
    FILE *f;
    int sec, end, i, at, skip_from = -1, skip_to = -1;
    const char *insert = NULL;

    if (!app || !file) return 0;
    load(file, &pr);
    sec = find_section(&pr, app);
    if (!key) {                                 /* remove the whole section */
        if (sec >= 0) { find_key(&pr, sec, "", &end); skip_from = sec; skip_to = end; }
        at = -1;
    } else if (sec < 0) {                       /* new section at the end */
        at = pr.count;
        if (string) {
            snprintf(line, sizeof line, "[%s]\n%s=%s", app, key, string);
            insert = line;
        }
    } else if ((i = find_key(&pr, sec, key, &end)) >= 0) {
        skip_from = i; skip_to = i + 1;         /* replace or remove the key */
        at = i;
        if (string) { snprintf(line, sizeof line, "%s=%s", key, string); insert = line; }
    } else {                                    /* new key at the end of its section */
        at = end;
        while (at > sec + 1 && pr.lines[at - 1][strspn(pr.lines[at - 1], " \t")] == '\0') at--;
        if (string) { snprintf(line, sizeof line, "%s=%s", key, string); insert = line; }
    }

    path = unix_path(file);
    f = fopen(path, "w");
    free(path);
    if (!f) { release(&pr); return 0; }
    for (i = 0; i <= pr.count; i++) {
        if (i == at && insert) fprintf(f, "%s\r\n", insert);
        if (i == pr.count) break;
        if (i >= skip_from && i < skip_to) continue;
        fprintf(f, "%s\r\n", pr.lines[i]);
    }
    fclose(f);
    release(&pr);
    return 1;
}
