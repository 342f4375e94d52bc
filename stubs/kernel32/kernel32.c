/*
 * Stand-in for the two INI functions of Windows' kernel32 that IniNative declares. Mono looks for
 * "kernel32" as libkernel32.so beside the assembly; the build makes it there from this file.
 * They read and write real INI files: "[section]" lines, "key=value" lines, names compared without
 * regard to case, a backslash in the file name taken as a folder separator.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *file)
{
    char *path = strdup(file);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return path;
}

/* The whole file, or NULL when it can't be read. */
static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    char *text = malloc(size + 1);
    text[fread(text, 1, size, f)] = '\0';
    fclose(f);
    return text;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

/* Is this line "[section]"? */
static int is_section(const char *line, const char *section, int *any)
{
    char copy[1024];
    snprintf(copy, sizeof copy, "%s", line);
    char *s = trim(copy);
    size_t len = strlen(s);
    *any = len >= 2 && s[0] == '[' && s[len - 1] == ']';
    if (!*any) return 0;
    s[len - 1] = '\0';
    return strcasecmp(trim(s + 1), section) == 0;
}

/* When this line is "key=value", the value, trimmed; else NULL. */
static char *key_value(char *line, const char *key)
{
    char *eq = strchr(line, '=');
    if (!eq) return NULL;
    *eq = '\0';
    int match = strcasecmp(trim(line), key) == 0;
    *eq = '=';
    return match ? trim(eq + 1) : NULL;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    if (size <= 0) return 0;
    const char *found = def ? def : "";
    char *path = unix_path(file);
    char *text = read_file(path);
    char value[1024];
    if (text && section && key) {
        int in_section = 0, any;
        for (char *line = strtok(text, "\r\n"); line; line = strtok(NULL, "\r\n")) {
            int starts = is_section(line, section, &any);
            if (any) {
                in_section = starts;
                continue;
            }
            char *v = in_section ? key_value(line, key) : NULL;
            if (v) {
                size_t len = strlen(v);
                if (len >= 2 && (v[0] == '"' || v[0] == '\'') && v[len - 1] == v[0]) {
                    v[len - 1] = '\0';
                    v++;
                }
                snprintf(value, sizeof value, "%s", v);
                found = value;
                break;
            }
        }
    }
    strncpy(buffer, found, size - 1);
    buffer[size - 1] = '\0';
    free(text);
    free(path);
    return (int)strlen(buffer);
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    if (!section || !key || !value || !file) return 0;
    char *path = unix_path(file);
    char *text = read_file(path);
    if (!text) text = strdup("");
    size_t cap = strlen(text) + strlen(section) + strlen(key) + strlen(value) + 16;
    char *out = calloc(cap, 1);
    int in_section = 0, done = 0, any;
    char *line = text;
    while (*line) {
        char *next = line + strcspn(line, "\n");
        if (*next) next++;
        char saved = *next;
        *next = '\0';
        char copy[1024];
        snprintf(copy, sizeof copy, "%s", line);
        int starts = is_section(copy, section, &any);
        if (any && in_section && !done) {        /* the section ends without the key */
            sprintf(out + strlen(out), "%s=%s\r\n", key, value);
            done = 1;
        }
        if (any) in_section = starts;
        if (in_section && !any && !done && key_value(copy, key)) {
            sprintf(out + strlen(out), "%s=%s\r\n", key, value);
            done = 1;
        } else {
            strcat(out, line);
        }
        *next = saved;
        line = next;
    }
    if (!done) {
        if (*out && out[strlen(out) - 1] != '\n') strcat(out, "\r\n");
        if (!in_section) sprintf(out + strlen(out), "[%s]\r\n", section);
        sprintf(out + strlen(out), "%s=%s\r\n", key, value);
    }
    FILE *f = fopen(path, "wb");
    int ok = f != NULL;
    if (f) {
        fputs(out, f);
        fclose(f);
    }
    free(out);
    free(text);
    free(path);
    return ok;
}
