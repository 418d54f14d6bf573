/*
 * Stand-in for KERNEL32.DLL under Mono on Linux: the three ini-file calls that mdlSystem declares
 * (WritePrivateProfileString, GetPrivateProfileString, GetPrivateProfileInt), working on real ini
 * files. Mono reaches it through the dllmap in Syreza.dll.config and ExcelReadOnly.exe.config.
 * Strings come as UTF-8. Section and key names match without regard to case.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef struct {
    char **line;
    int count;
} Ini;

static char *dup_range(const char *s, size_t n)
{
    char *d = malloc(n + 1);
    memcpy(d, s, n);
    d[n] = '\0';
    return d;
}

/* Reads the file into lines without their line ends; a missing file gives no lines. */
static void ini_load(Ini *ini, const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text = NULL, *p, *end;
    long size;

    ini->line = NULL;
    ini->count = 0;
    if (f == NULL)
        return;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    text[size] = '\0';
    fclose(f);

    ini->line = malloc(sizeof(char *) * (size + 1));
    for (p = text; *p != '\0'; p = (*end == '\0') ? end : end + 1) {
        size_t n;
        end = strchr(p, '\n');
        if (end == NULL)
            end = p + strlen(p);
        n = end - p;
        if (n > 0 && p[n - 1] == '\r')
            n--;
        ini->line[ini->count++] = dup_range(p, n);
    }
    free(text);
}

static int ini_save(Ini *ini, const char *path)
{
    FILE *f = fopen(path, "wb");
    int i;
    if (f == NULL)
        return 0;
    for (i = 0; i < ini->count; i++)
        fprintf(f, "%s\r\n", ini->line[i]);
    fclose(f);
    return 1;
}

static void ini_free(Ini *ini)
{
    int i;
    for (i = 0; i < ini->count; i++)
        free(ini->line[i]);
    free(ini->line);
}

/* Compares s[0..n) with name, ignoring case and the blanks around s. */
static int same_name(const char *s, size_t n, const char *name)
{
    while (n > 0 && isspace((unsigned char)*s)) {
        s++;
        n--;
    }
    while (n > 0 && isspace((unsigned char)s[n - 1]))
        n--;
    return strlen(name) == n && strncasecmp(s, name, n) == 0;
}

/* The name of a "[section]" line, or NULL. */
static const char *section_of(const char *line, size_t *n)
{
    const char *close;
    while (isspace((unsigned char)*line))
        line++;
    if (*line != '[' || (close = strchr(line, ']')) == NULL)
        return NULL;
    *n = close - line - 1;
    return line + 1;
}

/* Index of the section's header line, or -1; *end is the line after the section. */
static int find_section(Ini *ini, const char *app, int *end)
{
    int i, start = -1;
    size_t n;
    const char *name;
    for (i = 0; i < ini->count; i++) {
        if ((name = section_of(ini->line[i], &n)) == NULL)
            continue;
        if (start >= 0)
            break;
        if (same_name(name, n, app))
            start = i;
    }
    *end = i;
    return start;
}

/* Index of the "key=value" line inside the section, or -1. */
static int find_key(Ini *ini, int start, int end, const char *key)
{
    int i;
    for (i = start + 1; i < end; i++) {
        const char *eq = strchr(ini->line[i], '=');
        if (ini->line[i][0] != ';' && eq != NULL && same_name(ini->line[i], eq - ini->line[i], key))
            return i;
    }
    return -1;
}

/* The value of app/key as a new string, or NULL when the file, section or key is missing. */
static char *read_value(const char *app, const char *key, const char *path)
{
    Ini ini;
    int start, end, k;
    char *value = NULL;

    if (app == NULL || key == NULL || path == NULL)
        return NULL;
    ini_load(&ini, path);
    start = find_section(&ini, app, &end);
    if (start >= 0 && (k = find_key(&ini, start, end, key)) >= 0) {
        const char *v = strchr(ini.line[k], '=') + 1;
        size_t n;
        while (isspace((unsigned char)*v))
            v++;
        n = strlen(v);
        while (n > 0 && isspace((unsigned char)v[n - 1]))
            n--;
        value = dup_range(v, n);
    }
    ini_free(&ini);
    return value;
}

static void remove_lines(Ini *ini, int from, int to)
{
    int i;
    for (i = from; i < to; i++)
        free(ini->line[i]);
    memmove(ini->line + from, ini->line + to, sizeof(char *) * (ini->count - to));
    ini->count -= to - from;
}

static void insert_line(Ini *ini, int at, char *text)
{
    ini->line = realloc(ini->line, sizeof(char *) * (ini->count + 1));
    memmove(ini->line + at + 1, ini->line + at, sizeof(char *) * (ini->count - at));
    ini->line[at] = text;
    ini->count++;
}

static char *key_line(const char *key, const char *value)
{
    char *text = malloc(strlen(key) + strlen(value) + 2);
    sprintf(text, "%s=%s", key, value);
    return text;
}

/* A null key deletes the section, a null value deletes the key; otherwise the key is set, the
 * file and the section being created when missing. */
int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *path)
{
    Ini ini;
    int start, end, k, last, ok;

    if (app == NULL || path == NULL)
        return 0;
    ini_load(&ini, path);
    start = find_section(&ini, app, &end);
    if (key == NULL) {
        if (start >= 0)
            remove_lines(&ini, start, end);
    } else if (value == NULL) {
        if (start >= 0 && (k = find_key(&ini, start, end, key)) >= 0)
            remove_lines(&ini, k, k + 1);
    } else if (start < 0) {
        char *header = malloc(strlen(app) + 3);
        sprintf(header, "[%s]", app);
        insert_line(&ini, ini.count, header);
        insert_line(&ini, ini.count, key_line(key, value));
    } else if ((k = find_key(&ini, start, end, key)) >= 0) {
        free(ini.line[k]);
        ini.line[k] = key_line(key, value);
    } else {
        for (last = end; last - 1 > start && ini.line[last - 1][0] == '\0'; last--)
            ;
        insert_line(&ini, last, key_line(key, value));
    }
    ok = ini_save(&ini, path);
    ini_free(&ini);
    return ok;
}

/* Copies the value, or the default, into the buffer and returns how many bytes it copied. As in the
 * ANSI function, size counts bytes: at most size-1 are copied, cut between UTF-8 characters. */
int GetPrivateProfileString(const char *app, const char *key, const char *def, char *buffer, int size, const char *path)
{
    char *value = read_value(app, key, path);
    const char *src = value != NULL ? value : (def != NULL ? def : "");
    size_t bytes = strlen(src);

    if (buffer == NULL || size <= 0) {
        free(value);
        return 0;
    }
    if (bytes > (size_t)size - 1) {
        bytes = size - 1;
        /* back to the start of the character that would be cut */
        while (bytes > 0 && (src[bytes] & 0xC0) == 0x80)
            bytes--;
    }
    memcpy(buffer, src, bytes);
    buffer[bytes] = '\0';
    free(value);
    return (int)bytes;
}

/* The value read as a signed decimal integer (0 when it starts with no number), or the default. */
int GetPrivateProfileInt(const char *app, const char *key, int def, const char *path)
{
    char *value = read_value(app, key, path);
    int result = def;
    if (value != NULL) {
        result = (int)strtol(value, NULL, 10);
        free(value);
    }
    return result;
}
