/*
 * Windows API stand-in for running Clipanizer under Mono on Linux.
 *
 * The Visual Basic code declares functions from kernel32, user32, uxtheme and dwmapi, which do
 * not exist here. Each assembly's .dll.config (or the updater's app.config) maps those entries
 * to this library with Mono's dllmap.
 *
 * - GetPrivateProfileStringA / WritePrivateProfileStringA: a real INI file reader and writer.
 * - LoadCursor / SetCursor, SetWindowTheme / IsThemeActive / IsAppThemed and
 *   DwmIsCompositionEnabled: plain stand-ins that answer "no theme, no composition" and do
 *   nothing, so the calling code runs.
 *
 * Build: gcc -shared -fPIC -o libwinapi.so winapi.c
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Reads the whole file into a NUL-terminated buffer; NULL when it can't be read. */
static char *read_file(const char *path, size_t *length)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long size;

    if (f == NULL)
        return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = malloc(size + 1);
    *length = fread(text, 1, size, f);
    text[*length] = '\0';
    fclose(f);
    return text;
}

/* Narrows [*start, *end) to the text without surrounding blanks. */
static void trim(const char **start, const char **end)
{
    while (*start < *end && isspace((unsigned char)**start))
        (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1]))
        (*end)--;
}

static int same(const char *start, const char *end, const char *name)
{
    size_t length = strlen(name);
    return (size_t)(end - start) == length && strncasecmp(start, name, length) == 0;
}

/*
 * Walks the INI text line by line. For the line that holds key in section, *value and *value_end
 * frame its value and *line, *next frame the line itself. Otherwise *value is NULL, and *next is
 * where a new key line of the section belongs (after its last line that is not blank), or NULL
 * when there is no such section.
 */
static void find_key(const char *text, const char *section, const char *key,
                     const char **line, const char **next, const char **value, const char **value_end)
{
    const char *p = text;
    int in_section = 0;

    *value = NULL;
    *next = NULL;
    while (*p) {
        const char *start = p, *end = strchr(p, '\n'), *equals;
        const char *after = end ? end + 1 : p + strlen(p);
        if (end == NULL)
            end = after;
        trim(&start, &end);
        *line = p;
        p = after;
        if (start < end && *start == '[') {
            const char *name = start + 1, *name_end = memchr(start, ']', end - start);
            if (name_end == NULL)
                name_end = end;
            trim(&name, &name_end);
            in_section = same(name, name_end, section);
            if (in_section)
                *next = after;
            continue;
        }
        if (!in_section || start == end)
            continue;
        *next = after;
        equals = memchr(start, '=', end - start);
        if (equals != NULL) {
            const char *name = start, *name_end = equals;
            trim(&name, &name_end);
            if (same(name, name_end, key)) {
                *value = equals + 1;
                *value_end = end;
                trim(value, value_end);
                return;
            }
        }
    }
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *fallback,
                             char *buffer, int size, const char *path)
{
    size_t length = 0;
    char *text = read_file(path, &length);
    const char *line, *next, *value = NULL, *value_end = NULL;

    if (size <= 0)
        return 0;
    if (text != NULL)
        find_key(text, section, key, &line, &next, &value, &value_end);
    if (value == NULL) {
        value = fallback ? fallback : "";
        value_end = value + strlen(value);
    }
    length = value_end - value;
    if (length > (size_t)size - 1)
        length = size - 1;
    memcpy(buffer, value, length);
    buffer[length] = '\0';
    free(text);
    return (int)length;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *path)
{
    size_t length = 0;
    char *text = read_file(path, &length);
    const char *line = NULL, *next = NULL, *old = NULL, *old_end = NULL, *cut, *resume;
    FILE *f;
    int ok;

    if (text == NULL)
        text = calloc(1, 1);
    find_key(text, section, key, &line, &next, &old, &old_end);
    f = fopen(path, "wb");
    if (f == NULL) {
        free(text);
        return 0;
    }
    if (old != NULL) {
        cut = line;
        resume = next;
    } else {
        cut = resume = next ? next : text + length;
    }
    fwrite(text, 1, cut - text, f);
    if (cut > text && cut[-1] != '\n')
        fputc('\n', f);
    if (old == NULL && next == NULL)
        fprintf(f, "[%s]\n", section);
    fprintf(f, "%s=%s\n", key, value ? value : "");
    fwrite(resume, 1, text + length - resume, f);
    ok = fclose(f) == 0;
    free(text);
    return ok;
}

int LoadCursor(int instance, int name) { return 0; }
int SetCursor(int cursor) { return 0; }
int SetWindowTheme(void *window, const void *app_name, const void *id_list) { return 0; }
int IsThemeActive(void) { return 0; }
int IsAppThemed(void) { return 0; }

int DwmIsCompositionEnabled(int *enabled)
{
    *enabled = 0;
    return 0;
}
