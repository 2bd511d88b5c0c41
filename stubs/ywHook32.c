/*
 * Stand-in for YapWall's ywHook32.dll (libywHook32.so, which Mono loads for Lib "ywHook32.dll").
 * IsWow64 answers as on Windows: nonzero only for a 32-bit process on a 64-bit system.
 */
#include <string.h>
#include <sys/utsname.h>

int IsWow64(void)
{
    struct utsname u;

    return sizeof(void *) == 4 && uname(&u) == 0 && strstr(u.machine, "64") != NULL;
}
