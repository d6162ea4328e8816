/* Stand-in for the two Windows kernel32 INI calls, GetPrivateProfileString and
 * WritePrivateProfileString, which Mono cannot serve on Linux. Built into libkernel32.so by
 * kernel32.targets. Windows behaviour: section and key matched without case, values trimmed,
 * the default copied when the file, section or key is missing, a write creates the file,
 * section or key and replaces an existing value; '\' is taken as the path separator. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

static char *unix_path(const char *file)
{
    char *path = strdup(file ? file : ""), *c;
    for (c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return path;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = 0;
    return s;
}

/* Reads the whole file; NULL when it cannot be opened. */
static char *read_all(const char *path)
{
    FILE *f;
    char *text;
    long size;
    struct stat st;
    if (stat(path, &st) != 0 || !S_ISREG(st.st_mode) || !(f = fopen(path, "rb"))) return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = calloc(size + 2, 1);
    if (fread(text, 1, size, f) != (size_t)size) size = 0;
    text[size] = 0;
    fclose(f);
    return text;
}

/* Is this line "[section]"? */
static int is_section(const char *line, const char *section)
{
    char buf[1024], want[512], *name, *close;
    snprintf(buf, sizeof buf, "%s", line);
    name = trim(buf);
    if (*name != '[' || !(close = strrchr(name, ']'))) return 0;
    *close = 0;
    if (section == NULL) return 1;
    snprintf(want, sizeof want, "%s", section);
    return strcasecmp(trim(name + 1), trim(want)) == 0;
}

/* Is this line "key=value"? Then *value points at the trimmed value inside buf. */
static int is_key(const char *line, const char *key, char *buf, size_t n, char **value)
{
    char want[512], *eq;
    snprintf(buf, n, "%s", line);
    if (!(eq = strchr(buf, '='))) return 0;
    *eq = 0;
    snprintf(want, sizeof want, "%s", key);
    if (strcasecmp(trim(buf), trim(want)) != 0) return 0;
    *value = trim(eq + 1);
    return 1;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *ret, int size, const char *file)
{
    char *path = unix_path(file), *text = read_all(path), *line, *save = NULL, *value;
    const char *found = NULL;
    char buf[4096];
    int in_section = 0, len;
    if (text && section && key)
        for (line = strtok_r(text, "\r\n", &save); line && !found; line = strtok_r(NULL, "\r\n", &save)) {
            if (is_section(line, NULL)) in_section = is_section(line, section);
            else if (in_section && is_key(line, key, buf, sizeof buf, &value)) found = value;
        }
    if (!found) {
        snprintf(buf, sizeof buf, "%s", def ? def : "");
        found = trim(buf);
    }
    len = 0;
    if (size > 0) {
        len = (int)strlen(found);
        if (len > size - 1) len = size - 1;
        memmove(ret, found, len);
        ret[len] = 0;
    }
    free(text);
    free(path);
    return len;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    char *path = unix_path(file), *text = read_all(path), *line, *next, *old;
    char buf[4096];
    int in_section = 0, section_seen = 0, done = 0;
    FILE *out;
    if (!section || !(out = fopen(path, "wb"))) {
        free(text);
        free(path);
        return 0;
    }
    for (line = text; line && *line; line = next) {
        next = strchr(line, '\n');
        if (next) *next++ = 0;
        if (is_section(line, NULL)) {
            if (in_section && !done && key && value) {
                fprintf(out, "%s=%s\n", key, value);
                done = 1;
            }
            in_section = is_section(line, section);
            section_seen |= in_section;
            if (in_section && !key) continue;
        } else if (in_section && !key) {
            continue;
        } else if (in_section && !done && is_key(line, key, buf, sizeof buf, &old)) {
            if (value) fprintf(out, "%s=%s\n", key, value);
            done = 1;
            continue;
        }
        fprintf(out, "%s\n", line);
    }
    if (!done && key && value) {
        if (!section_seen) fprintf(out, "[%s]\n", section);
        fprintf(out, "%s=%s\n", key, value);
    }
    fclose(out);
    free(text);
    free(path);
    return 1;
}

int GetPrivateProfileStringA(const char *s, const char *k, const char *d, char *r, int n, const char *f)
{
    return GetPrivateProfileString(s, k, d, r, n, f);
}

int WritePrivateProfileStringA(const char *s, const char *k, const char *v, const char *f)
{
    return WritePrivateProfileString(s, k, v, f);
}
