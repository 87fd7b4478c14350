/* Stand-in for the one part of Windows' user32.dll that this program and the printer-library
 * stand-in use, for Mono on Linux, which has no user32.dll.
 * RegisterWindowMessageA: the same id for the same string in every process, from a hash of the
 * string, inside the range &HC000..&HFFFF that Windows gives registered messages. */
#include <stdint.h>

uint32_t RegisterWindowMessageA(const char *name)
{
    uint32_t hash = 2166136261u; /* FNV-1a */
    for (; name && *name; name++)
        hash = (hash ^ (unsigned char)*name) * 16777619u;
    return 0xC000 + hash % 0x4000;
}
