/* Stand-in for Windows' kernel32.dll, which Linux does not have: Mono loads this as
   libkernel32.so for Form1's Declare of WritePrivateProfileStringA, the one function called.
   It sets Key=Value under [Section] of the file, creating the file or the section when missing
   and replacing the key where the section already has it; every other line stays as it was. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Whether the line (up to its end) names the section: "[name]". */
static int is_section(const char *line, const char *end, const char *name)
{
    size_t n = strlen(name);
    return line < end && *line == '[' && (size_t)(end - line) > n + 1 &&
           strncasecmp(line + 1, name, n) == 0 && line[n + 1] == ']';
}

/* Whether the line sets the key: "key=..." or "key =...". */
static int is_key(const char *line, const char *end, const char *key)
{
    size_t n = strlen(key);
    if ((size_t)(end - line) <= n || strncasecmp(line, key, n) != 0) return 0;
    for (line += n; line < end && (*line == ' ' || *line == '\t'); line++) {}
    return line < end && *line == '=';
}

long WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                                const char *file_name)
{
    char *text = NULL;
    long size = 0;
    FILE *file = fopen(file_name, "rb");
    if (file) {
        fseek(file, 0, SEEK_END);
        size = ftell(file);
        rewind(file);
        text = malloc(size + 1);
        size = (long)fread(text, 1, size, file);
        fclose(file);
    }
    file = fopen(file_name, "wb");
    if (!file) { free(text); return 0; }

    int in_section = 0, done = 0;
    const char *line = text, *stop = text + size;
    while (line < stop) {
        const char *end = memchr(line, '\n', stop - line);
        const char *next = end ? end + 1 : stop;
        if (end && end > line && end[-1] == '\r') end--;
        if (!end) end = stop;
        if (*line == '[') {
            if (in_section && !done) { fprintf(file, "%s=%s\r\n", key, value); done = 1; }
            in_section = is_section(line, end, section);
        } else if (in_section && !done && is_key(line, end, key)) {
            fprintf(file, "%s=%s\r\n", key, value);
            done = 1;
            line = next;
            continue;
        }
        fwrite(line, 1, next - line, file);
        if (next == stop && end == stop && end > line && !done) fputs("\r\n", file);
        line = next;
    }
    if (!done) {
        if (!in_section) fprintf(file, "[%s]\r\n", section);
        fprintf(file, "%s=%s\r\n", key, value);
    }
    fclose(file);
    free(text);
    return 1;
}
