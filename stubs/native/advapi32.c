/* Stand-in for the advapi32 security entry points of the wizard: this system keeps no access
 * control lists, so a security descriptor is accepted as it is. */
#include <errno.h>

int InitializeSecurityDescriptor(void *descriptor, int revision)
{
    errno = 0;
    return 1;
}

int SetSecurityDescriptorDacl(void *descriptor, int daclPresent, void *dacl, int daclDefaulted)
{
    errno = 0;
    return 1;
}
