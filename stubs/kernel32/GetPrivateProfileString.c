/*
 * Stand-in for the Windows API KERNEL32 GetPrivateProfileString, for Mono on Linux.
 *
 * CommonClassLib's InitializingInfo declares the function "Auto" from "KERNEL32.DLL"; Mono
 * marshals its strings as UTF-8 here, and CommonClassLib.dll.config maps the DLL to the
 * library built from this file (libkernel32.so). It reads the ini file for real:
 *   - "[section]" lines and "key=value" lines; names compare case-insensitively and names
 *     and values are trimmed, as Windows does; lines starting with ';' are comments;
 *   - backslashes in the file path are read as '/', as Windows paths are written;
 *   - a missing file, section or key gives the default (NULL counts as ""), with its
 *     trailing blanks dropped as Windows does;
 *   - the result is copied truncated to size - 1 bytes (never splitting a UTF-8 character)
 *     and NUL-terminated; the return value is the number of bytes copied.
 * Only the single-value form is provided (a NULL section or key gives the default).
 */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

/* Trims leading and trailing white space in place and returns the start. */
static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s))
        s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        end--;
    *end = '\0';
    return s;
}

/* Copies src into buffer, truncated to size - 1 bytes on a UTF-8 character boundary. */
static int copy_value(const char *src, char *buffer, int size)
{
    size_t n;
    if (buffer == NULL || size <= 0)
        return 0;
    n = strlen(src);
    if (n > (size_t)(size - 1)) {
        n = (size_t)(size - 1);
        while (n > 0 && ((unsigned char)src[n] & 0xC0) == 0x80)
            n--;
    }
    memcpy(buffer, src, n);
    buffer[n] = '\0';
    return (int)n;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *buffer, int size, const char *file)
{
    char line[4096], name[1024], path[4096], defbuf[4096];
    int in_section = 0;
    size_t n;
    FILE *fp;

    if (file != NULL) {
        snprintf(path, sizeof path, "%s", file);
        for (n = 0; path[n] != '\0'; n++)
            if (path[n] == '\\')
                path[n] = '/';
    }
    if (section != NULL && key != NULL && file != NULL && (fp = fopen(path, "r")) != NULL) {
        snprintf(name, sizeof name, "%s", key);
        key = trim(name);
        while (fgets(line, sizeof line, fp) != NULL) {
            char *p = line, *eq;
            if (strncmp(p, "\xEF\xBB\xBF", 3) == 0)
                p += 3;
            p = trim(p);
            if (*p == '\0' || *p == ';')
                continue;
            if (*p == '[') {
                char *close = strchr(p, ']');
                if (close != NULL) {
                    *close = '\0';
                    in_section = strcasecmp(trim(p + 1), section) == 0;
                }
                continue;
            }
            if (!in_section || (eq = strchr(p, '=')) == NULL)
                continue;
            *eq = '\0';
            if (strcasecmp(trim(p), key) == 0) {
                fclose(fp);
                return copy_value(trim(eq + 1), buffer, size);
            }
        }
        fclose(fp);
    }
    snprintf(defbuf, sizeof defbuf, "%s", def == NULL ? "" : def);
    for (n = strlen(defbuf); n > 0 && defbuf[n - 1] == ' '; n--)
        defbuf[n - 1] = '\0';
    return copy_value(defbuf, buffer, size);
}
