/*
 * Stand-in for the two INI functions of the Windows KERNEL32.DLL that RegAccess7 calls:
 * GetPrivateProfileStringA and WritePrivateProfileStringA. Each program's config maps
 * KERNEL32.DLL to this library through a Mono dllmap. Files are plain INI files:
 * [section] lines and key=value lines; sections and keys match without regard to case.
 * A path may use backslashes, as the programs write it; they are read as slashes.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/file.h>
#include <unistd.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s))
        s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = '\0';
    return s;
}

/* Reads the whole file (locked by the caller) into a NUL-terminated buffer. */
static char *read_all(FILE *f)
{
    long n;
    char *buf;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    buf[n] = '\0';
    return buf;
}

/* Copies the line that starts at line (trimmed to the work buffer) and gives the next one. */
static char *copy_line(char *line, char *work, size_t size)
{
    char *end = strchr(line, '\n');
    size_t n;
    end = end ? end + 1 : line + strlen(line);
    n = (size_t)(end - line);
    if (n >= size)
        n = size - 1;
    memcpy(work, line, n);
    work[n] = '\0';
    return end;
}

/* Is this line "[section]"? */
static int is_section(char *line, const char *section)
{
    char *s = trim(line), *e;
    if (*s != '[' || (e = strchr(s, ']')) == NULL)
        return 0;
    *e = '\0';
    return strcasecmp(trim(s + 1), section) == 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt,
                             char *ret, int size, const char *file)
{
    char *path, *buf, *line, *next, *value = NULL;
    int in_section = 0, n;
    FILE *f;
    if (size <= 0)
        return 0;
    path = unix_path(file);
    f = fopen(path, "r");
    free(path);
    if (f != NULL) {
        flock(fileno(f), LOCK_SH);
        buf = read_all(f);
        fclose(f);
        for (line = buf; *line && value == NULL; line = next) {
            char work[4096], *eq;
            next = copy_line(line, work, sizeof work);
            if (*trim(work) == '[') {
                in_section = is_section(work, section);
            } else if (in_section && (eq = strchr(work, '=')) != NULL) {
                *eq = '\0';
                if (strcasecmp(trim(work), key) == 0)
                    value = strdup(trim(eq + 1));
            }
        }
        free(buf);
    }
    if (value == NULL)
        value = strdup(deflt ? deflt : "");
    n = (int)strlen(value);
    if (n > size - 1)
        n = size - 1;
    memcpy(ret, value, n);
    ret[n] = '\0';
    free(value);
    return n;
}

/* Writes key=value into the section, creating the file, the section or the key as needed;
   a NULL value deletes the key, as on Windows. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *buf, *out, *line, *next;
    int in_section = 0, done = 0, ok;
    FILE *f = fopen(path, "r+");
    if (f == NULL)
        f = fopen(path, "w+");
    free(path);
    if (f == NULL)
        return 0;
    flock(fileno(f), LOCK_EX);
    buf = read_all(f);
    out = malloc(strlen(buf) + strlen(section) + strlen(key) + (value ? strlen(value) : 0) + 16);
    out[0] = '\0';
    /* The key's line is replaced where it stands, or the key is added at the end of its section;
       a missing section is added at the end of the file. */
    for (line = buf; *line; line = next) {
        char work[4096], *eq;
        next = copy_line(line, work, sizeof work);
        if (*trim(work) == '[') {
            if (in_section && !done && value)
                sprintf(out + strlen(out), "%s=%s\n", key, value);
            done = done || in_section;
            in_section = is_section(work, section);
        } else if (in_section && !done && (eq = strchr(work, '=')) != NULL) {
            *eq = '\0';
            if (strcasecmp(trim(work), key) == 0) {
                if (value)
                    sprintf(out + strlen(out), "%s=%s\n", key, value);
                done = 1;
                continue;
            }
        }
        strncat(out, line, (size_t)(next - line));
        if (next[-1] != '\n')
            strcat(out, "\n");
    }
    if (!done && value) {
        if (!in_section)
            sprintf(out + strlen(out), "[%s]\n", section);
        sprintf(out + strlen(out), "%s=%s\n", key, value);
    }
    rewind(f);
    ok = fwrite(out, 1, strlen(out), f) == strlen(out);
    fflush(f);
    ok = ok && ftruncate(fileno(f), (off_t)strlen(out)) == 0;
    fclose(f);
    free(buf);
    free(out);
    return ok;
}
