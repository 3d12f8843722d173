/*
 * Stand-in for the two ini functions of the Windows kernel32.dll that General.IniFile declares,
 * GetPrivateProfileStringA and WritePrivateProfileStringA. The build compiles it with gcc into
 * libkernel32.so beside the exe, where Mono looks for "kernel32". It reads and writes
 * Windows-style ini files: [section] headers and key=value lines, section and key names compared
 * without regard to case. The file name comes in the program's Windows form; its backslashes are
 * taken as this machine's separators.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *name)
{
    char *path = strdup(name);
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    return path;
}

/* The whole file as one NUL-terminated text, or NULL when it is missing. */
static char *read_all(const char *name)
{
    char *path = unix_path(name);
    FILE *f = fopen(path, "rb");
    free(path);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    text[size] = '\0';
    fclose(f);
    return text;
}

/* Text from start to end with the blanks around it cut off, as a new string. */
static char *trimmed(const char *start, const char *end)
{
    while (start < end && isspace((unsigned char)*start))
        start++;
    while (end > start && isspace((unsigned char)end[-1]))
        end--;
    return strndup(start, end - start);
}

/*
 * Walks the lines of text. Sets *sec_end to the end of the given section (the start of the next
 * section header or the end of the text), or NULL when the section is missing, and returns the
 * start of the key's line in it, or NULL when the key is missing.
 */
static char *find_key(char *text, const char *section, const char *key, char **sec_end)
{
    int in_section = 0;
    char *found = NULL;
    *sec_end = NULL;
    for (char *line = text; *line;) {
        char *eol = strchr(line, '\n');
        char *next = eol ? eol + 1 : line + strlen(line);
        char *name = trimmed(line, eol ? eol : next);
        if (name[0] == '[') {
            if (in_section) {
                free(name);
                *sec_end = line;
                return found;
            }
            char *close = strchr(name, ']');
            char *sec = trimmed(name + 1, close ? close : name + strlen(name));
            in_section = strcasecmp(sec, section) == 0;
            free(sec);
        } else if (in_section && !found) {
            char *eq = strchr(name, '=');
            if (eq) {
                char *k = trimmed(name, eq);
                if (strcasecmp(k, key) == 0)
                    found = line;
                free(k);
            }
        }
        free(name);
        line = next;
    }
    if (in_section)
        *sec_end = text + strlen(text);
    return found;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    char *text = read_all(file);
    char *value = NULL;
    if (text) {
        char *sec_end;
        char *line = find_key(text, section, key, &sec_end);
        if (line) {
            char *eol = strchr(line, '\n');
            value = trimmed(strchr(line, '=') + 1, eol ? eol : line + strlen(line));
        }
        free(text);
    }
    const char *result = value ? value : def;
    int len = (int)strlen(result);
    if (len > size - 1)
        len = size - 1;
    memcpy(buffer, result, len);
    buffer[len] = '\0';
    free(value);
    return len;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *text = read_all(file);
    if (!text)
        text = strdup("");
    char *sec_end;
    char *line = find_key(text, section, key, &sec_end);
    char *before_end, *after_start;
    char *entry;
    if (line) {
        /* Replace the key's line where it stands. */
        char *eol = strchr(line, '\n');
        before_end = line;
        after_start = eol ? eol + 1 : line + strlen(line);
        entry = malloc(strlen(key) + strlen(value) + 4);
        sprintf(entry, "%s=%s\r\n", key, value);
    } else if (sec_end) {
        /* Add the key at the end of its section, after its last non-blank line. */
        while (sec_end > text && isspace((unsigned char)sec_end[-1]))
            sec_end--;
        before_end = after_start = sec_end;
        entry = malloc(strlen(key) + strlen(value) + 6);
        sprintf(entry, "\r\n%s=%s", key, value);
    } else {
        /* Add the section at the end of the file. */
        before_end = after_start = text + strlen(text);
        entry = malloc(strlen(section) + strlen(key) + strlen(value) + 10);
        sprintf(entry, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    char *path = unix_path(file);
    FILE *f = fopen(path, "wb");
    free(path);
    int ok = f != NULL;
    if (f) {
        fwrite(text, 1, before_end - text, f);
        fputs(entry, f);
        fputs(after_start, f);
        fclose(f);
    }
    free(entry);
    free(text);
    return ok;
}
