/* Stand-in for the Windows DLL wininet, of which the program calls InternetGetConnectedState
   alone. Built as libwininet.so beside Geocoder.exe, where Mono finds it for the Declare.
   Connected when a network interface other than loopback is up, reported as a LAN (flag 2).
   As in Windows, the flags, the reserved value and the result are 32 bits, and dwflags is
   passed ByRef. */
#include <ifaddrs.h>
#include <net/if.h>
#include <stdint.h>

int32_t InternetGetConnectedState(uint32_t *dwflags, uint32_t dwReserved)
{
    struct ifaddrs *list, *i;
    int32_t connected = 0;
    (void)dwReserved;
    *dwflags = 0;
    if (getifaddrs(&list) != 0)
        return 0;
    for (i = list; i; i = i->ifa_next)
        if ((i->ifa_flags & IFF_UP) && !(i->ifa_flags & IFF_LOOPBACK))
            connected = 1;
    freeifaddrs(list);
    if (connected)
        *dwflags = 2;
    return connected;
}
