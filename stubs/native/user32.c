/* Stand-in for user32's FindWindowA: no window of another program exists on this system. */
#include <errno.h>

int FindWindowA(const char *className, const char *windowName)
{
    errno = 0;
    return 0;
}
