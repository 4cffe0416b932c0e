/* Stand-in for the kernel32 entry points that the wizard's Declare lines reach on this system:
 * debug output (standard error), INI file reading, directory creation and error message text.
 * Paths may use backslashes, as the Windows code writes them. */
#include <ctype.h>
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

static void unixPath(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s))
        s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        *--end = 0;
    return s;
}

/* Copies src into the caller's buffer, cut to size - 1 characters; returns the length copied. */
static int copyOut(const char *src, char *buffer, int size)
{
    int n = (int)strlen(src);
    if (size <= 0)
        return 0;
    if (n > size - 1)
        n = size - 1;
    memcpy(buffer, src, n);
    buffer[n] = 0;
    return n;
}

void OutputDebugStringA(const char *message)
{
    fputs(message ? message : "", stderr);
    fflush(stderr);
    errno = 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *defaultValue,
                             char *buffer, int size, const char *fileName)
{
    char path[4096], line[4096], current[1024] = "";
    const char *found = NULL;
    int result;
    FILE *file;

    unixPath(fileName ? fileName : "", path, sizeof path);
    file = fopen(path, "r");
    if (file) {
        while (!found && fgets(line, sizeof line, file)) {
            char *text = trim(line), *equal;
            if (*text == ';' || *text == 0)
                continue;
            if (*text == '[') {
                char *close = strchr(text, ']');
                if (close)
                    *close = 0;
                snprintf(current, sizeof current, "%s", trim(text + 1));
                continue;
            }
            equal = strchr(text, '=');
            if (!equal || !section || !key || strcasecmp(current, section) != 0)
                continue;
            *equal = 0;
            if (strcasecmp(trim(text), key) == 0)
                found = trim(equal + 1);
        }
    }
    result = copyOut(found ? found : (defaultValue ? defaultValue : ""), buffer, size);
    if (file)
        fclose(file);
    errno = 0;
    return result;
}

int CreateDirectoryA(const char *pathName, void *securityAttributes)
{
    char path[4096];
    int ok;
    unixPath(pathName ? pathName : "", path, sizeof path);
    ok = mkdir(path, 0777) == 0;
    if (ok)
        errno = 0;
    return ok;
}

int FormatMessageA(int flags, void *source, int messageId, int languageId, char *buffer, int size,
                   void *arguments)
{
    char text[1024];
    snprintf(text, sizeof text, "%s\r\n", strerror(messageId));
    errno = 0;
    return copyOut(text, buffer, size);
}
