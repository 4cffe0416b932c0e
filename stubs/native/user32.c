/* Stand-in for user32's FindWindowA: no window of another program exists on this system, so no
 * window is found, whatever the class (an empty class name means any class) and title. */
#include <errno.h>

int FindWindowA(const char *className, const char *windowName)
{
    errno = 0;
    return 0;
}
