/* Stand-in for shfolder's SHGetFolderPathA: the user's folders under the home directory
 * (application data in ~/.config, the startup folder in ~/.config/autostart). */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define CSIDL_STARTUP 0x07
#define CSIDL_APPDATA 0x1A
#define CSIDL_FLAG_CREATE 0x8000
#define E_INVALIDARG ((int)0x80070057)

int SHGetFolderPathA(int owner, int folder, int token, int flags, char *path)
{
    const char *home = getenv("HOME");
    char result[4096];

    switch (folder & ~CSIDL_FLAG_CREATE) {
    case CSIDL_APPDATA:
        snprintf(result, sizeof result, "%s/.config", home ? home : "");
        break;
    case CSIDL_STARTUP:
        snprintf(result, sizeof result, "%s/.config/autostart", home ? home : "");
        break;
    default:
        return E_INVALIDARG;
    }
    if (folder & CSIDL_FLAG_CREATE) {
        char *slash;
        for (slash = strchr(result + 1, '/'); slash; slash = strchr(slash + 1, '/')) {
            *slash = 0;
            mkdir(result, 0777);
            *slash = '/';
        }
        mkdir(result, 0777);
    }
    strncpy(path, result, 259);
    path[259] = 0;
    errno = 0;
    return 0;
}
