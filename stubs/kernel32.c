/* Stand-in for Windows' kernel32 under Mono: the two INI-file calls that ClsINI
   declares (WritePrivateProfileStringA, GetPrivateProfileStringA), with
   Windows' meaning. Built by kernel32.targets into libkernel32.so beside the
   program. Strings are UTF-8 as Mono passes them; '\' in a path is '/'. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <errno.h>

typedef struct { char **line; int count; } Lines;

static char *path_of(const char *file)
{
    char *p = strdup(file), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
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

static Lines load(const char *path)
{
    Lines l = { NULL, 0 };
    char buf[4096];
    FILE *f = fopen(path, "r");
    if (!f) return l;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        l.line = realloc(l.line, (l.count + 1) * sizeof(char *));
        l.line[l.count++] = strdup(buf);
    }
    fclose(f);
    return l;
}

static void drop(Lines *l)
{
    int i;
    for (i = 0; i < l->count; i++) free(l->line[i]);
    free(l->line);
}

/* Section header named name (any case)? */
static int is_section(const char *line, const char *name)
{
    char tmp[4096], *t, *end;
    snprintf(tmp, sizeof tmp, "%s", line);
    t = trim(tmp);
    if (*t != '[' || !(end = strchr(t, ']'))) return 0;
    *end = 0;
    return name == NULL || strcasecmp(trim(t + 1), name) == 0;
}

/* Value of the line if it sets key (any case), else NULL; points into line. */
static char *value_of(char *line, const char *key)
{
    char tmp[4096], *eq = strchr(line, '=');
    if (!eq || eq - line >= (long)sizeof tmp) return NULL;
    memcpy(tmp, line, eq - line);
    tmp[eq - line] = 0;
    return strcasecmp(trim(tmp), key) == 0 ? eq + 1 : NULL;
}

/* Index of the section's header, or -1; *end gets the index after its last line. */
static int find_section(Lines *l, const char *section, int *end)
{
    int i, start = -1;
    for (i = 0; i < l->count; i++) {
        if (!is_section(l->line[i], NULL)) continue;
        if (start >= 0) break;
        if (is_section(l->line[i], section)) start = i;
    }
    *end = i;
    return start;
}

int WritePrivateProfileStringA(const char *section, const char *key,
                               const char *value, const char *file)
{
    char *path = path_of(file);
    Lines l = load(path);
    int i, end, start = find_section(&l, section, &end), cut = -1, ncut = 0, ok;
    char *added = NULL;
    FILE *f;

    if (key == NULL) {
        if (start >= 0) { cut = start; ncut = end - start; }
    } else {
        for (i = start + 1; start >= 0 && i < end; i++)
            if (value_of(l.line[i], key)) { cut = i; ncut = 1; break; }
        if (value != NULL) {
            added = malloc(strlen(section) + strlen(key) + strlen(value) + 8);
            if (start < 0) sprintf(added, "[%s]\r\n%s=%s", section, key, value);
            else sprintf(added, "%s=%s", key, value);
        }
    }
    if (cut < 0 && added == NULL) { drop(&l); free(path); return 1; }

    f = fopen(path, "w");
    ok = f != NULL;
    if (!ok) errno = errno == ENOENT ? 3 : 5;   /* Windows' last error: path not found, access denied */
    for (i = 0; ok && i <= l.count; i++) {
        if (added && i == (cut >= 0 ? cut : start >= 0 ? end : l.count))
            fprintf(f, "%s\r\n", added);                 /* replaces or adds */
        if (i == l.count || (i >= cut && i < cut + ncut)) continue;
        fprintf(f, "%s\r\n", l.line[i]);
    }
    if (f && fclose(f) != 0) ok = 0;
    free(added);
    drop(&l);
    free(path);
    return ok;
}

int GetPrivateProfileStringA(const char *section, const char *key,
                             const char *def, char *buffer, int size,
                             const char *file)
{
    char *path = path_of(file), *found = NULL, *v;
    Lines l = load(path);
    int i, end, start = find_section(&l, section, &end), n = 0, chars = 0;
    const char *from;

    for (i = start + 1; start >= 0 && key && i < end && !found; i++)
        if ((v = value_of(l.line[i], key))) found = trim(v);
    from = found ? found : def ? def : "";
    if (size > 0) {
        /* Copy whole UTF-8 characters while they fit in size-1 bytes. */
        while (from[n]) {
            int len = 1;
            while ((from[n + len] & 0xC0) == 0x80) len++;
            if (n + len > size - 1) break;
            n += len;
            chars++;
        }
        memcpy(buffer, from, n);
        buffer[n] = 0;
    }
    drop(&l);
    free(path);
    return chars;
}
