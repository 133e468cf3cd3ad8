/*
 * Stand-in for two functions of Windows' kernel32: GetPrivateProfileStringA and
 * WritePrivateProfileStringA, which PrideTor.IniFile calls to read and write settings.ini. Mono on
 * Linux has no kernel32; OLKeeper4.dll.config maps just these two names here.
 *
 * Profile semantics as the callers rely on them: sections and keys are found regardless of case,
 * the default is returned when either is missing, the copy is cut to the buffer and its length
 * returned; a key is updated in place or added to its section, a missing section is added at the
 * end, a missing file is created. Backslashes in the path are taken as separators.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAX_LINE 4096

static void unix_path(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = '\0';
}

/* Trims the string in place and returns its first non-blank character. */
static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s))
        s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return s;
}

/* The section's name when the line is "[name]", else NULL. */
static char *section_of(char *line)
{
    char *s = trim(line), *close;
    if (*s != '[' || !(close = strchr(s, ']')))
        return NULL;
    *close = '\0';
    return trim(s + 1);
}

/* Splits "key=value"; returns the key, or NULL when the line has none. */
static char *key_of(char *line, char **value)
{
    char *eq = strchr(line, '=');
    if (!eq)
        return NULL;
    *eq = '\0';
    *value = trim(eq + 1);
    return trim(line);
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *ret, int size,
                             const char *file)
{
    char path[MAX_LINE], line[MAX_LINE];
    const char *found = def ? def : "";
    char value_copy[MAX_LINE];
    int in_section = 0, n;
    FILE *f;

    if (!ret || size <= 0)
        return 0;
    unix_path(file, path, sizeof path);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            char *name, *value;
            if ((name = section_of(strcpy(value_copy, line))) != NULL) {
                in_section = strcasecmp(name, app) == 0;
                continue;
            }
            if (in_section && (name = key_of(line, &value)) != NULL && strcasecmp(name, key) == 0) {
                strcpy(value_copy, value);
                found = value_copy;
                break;
            }
        }
        fclose(f);
    }
    n = (int)strlen(found);
    if (n > size - 1)
        n = size - 1;
    memcpy(ret, found, (size_t)n);
    ret[n] = '\0';
    return n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char path[MAX_LINE], line[MAX_LINE], copy[MAX_LINE];
    char *out = NULL;
    size_t len = 0;
    FILE *f, *mem = open_memstream(&out, &len);
    int in_section = 0, section_seen = 0, written = 0;

    if (!mem)
        return 0;
    unix_path(file, path, sizeof path);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            char *name, *old;
            if (!strchr(line, '\n'))
                strcat(line, "\n");
            if ((name = section_of(strcpy(copy, line))) != NULL) {
                if (in_section && !written) {
                    fprintf(mem, "%s=%s\n", key, value);
                    written = 1;
                }
                in_section = strcasecmp(name, app) == 0;
                section_seen |= in_section;
            } else if (in_section && !written && (name = key_of(strcpy(copy, line), &old)) != NULL &&
                       strcasecmp(name, key) == 0) {
                fprintf(mem, "%s=%s\n", name, value);
                written = 1;
                continue;
            }
            fputs(line, mem);
        }
        fclose(f);
    }
    if (!written) {
        if (!section_seen)
            fprintf(mem, "[%s]\n", app);
        fprintf(mem, "%s=%s\n", key, value);
    }
    fclose(mem);
    if ((f = fopen(path, "w")) == NULL) {
        free(out);
        return 0;
    }
    written = fwrite(out, 1, len, f) == len;
    written &= fclose(f) == 0;
    free(out);
    return written;
}
