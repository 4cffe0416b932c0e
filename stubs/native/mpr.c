/* Stand-in for mpr's WNetGetUserA: the name of the user running the program. */
#include <errno.h>
#include <pwd.h>
#include <stdio.h>
#include <string.h>
#include <unistd.h>

#define ERROR_MORE_DATA 234

int WNetGetUserA(const char *name, char *userName, int *length)
{
    struct passwd *entry = getpwuid(getuid());
    const char *user = entry ? entry->pw_name : "";
    if ((int)strlen(user) + 1 > *length) {
        *length = (int)strlen(user) + 1;
        return ERROR_MORE_DATA;
    }
    strcpy(userName, user);
    errno = 0;
    return 0;
}
