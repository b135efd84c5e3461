/*
 * iphlpapi.c - stand-in for the Windows DLL iphlpapi.dll, for running GENEVA
 * under Mono on Linux. Built as libiphlpapi.so (see build.sh); Mono loads it
 * for Declare ... Lib "iphlpapi.dll" / DllImport("iphlpapi.dll") when it sits
 * beside the .exe.
 *
 * Only SendARP is provided, and it sends nothing: it looks DestIP up in the
 * kernel's IPv4 neighbour table (/proc/net/arp).
 *
 *   DWORD SendARP(IPAddr DestIP, IPAddr SrcIP, PVOID pMacAddr, PULONG PhyAddrLen)
 *
 * DestIP holds the address bytes in network order in memory (what
 * BitConverter.ToInt32(IPAddress.GetAddressBytes(), 0) gives), i.e. the same
 * layout as struct in_addr.s_addr. SrcIP is ignored (0 = INADDR_ANY).
 *
 * On success: the six MAC bytes are written to pMacAddr, *PhyAddrLen is set
 * to 6 and NO_ERROR (0) is returned. Only complete entries (ATF_COM) with a
 * 6-byte hardware address count. Otherwise a Windows error code is returned
 * and neither pMacAddr nor *PhyAddrLen is touched:
 *   ERROR_INVALID_PARAMETER   (87)   pMacAddr or PhyAddrLen is NULL
 *   ERROR_INVALID_USER_BUFFER (1784) *PhyAddrLen is 0
 *   ERROR_BUFFER_OVERFLOW     (111)  *PhyAddrLen is less than 6
 *   ERROR_NOT_SUPPORTED       (50)   /proc/net/arp cannot be read
 *   ERROR_BAD_NET_NAME        (67)   no complete entry for DestIP
 */

#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <arpa/inet.h>

#define EXPORT __attribute__((visibility("default")))

#define NO_ERROR                  0u
#define ERROR_NOT_SUPPORTED       50u
#define ERROR_BAD_NET_NAME        67u
#define ERROR_INVALID_PARAMETER   87u
#define ERROR_BUFFER_OVERFLOW     111u
#define ERROR_INVALID_USER_BUFFER 1784u

#define ATF_COM 0x02 /* completed entry (linux/if_arp.h) */

#define ARP_TABLE "/proc/net/arp"

static int parse_mac(const char *text, unsigned char mac[6])
{
    unsigned int b[6];
    char extra;
    int i;

    /* Exactly six colon-separated hex pairs, nothing after. */
    if (strlen(text) != 17)
        return 0;
    if (sscanf(text, "%2x:%2x:%2x:%2x:%2x:%2x%c",
               &b[0], &b[1], &b[2], &b[3], &b[4], &b[5], &extra) != 6)
        return 0;
    for (i = 0; i < 6; i++)
        mac[i] = (unsigned char)b[i];
    return 1;
}

EXPORT uint32_t SendARP(uint32_t DestIP, uint32_t SrcIP, void *pMacAddr,
                        uint32_t *PhyAddrLen)
{
    FILE *f;
    char line[512];
    unsigned char mac[6];
    int found = 0;

    (void)SrcIP;

    if (pMacAddr == NULL || PhyAddrLen == NULL)
        return ERROR_INVALID_PARAMETER;
    if (*PhyAddrLen == 0)
        return ERROR_INVALID_USER_BUFFER;
    if (*PhyAddrLen < 6)
        return ERROR_BUFFER_OVERFLOW;

    f = fopen(ARP_TABLE, "r");
    if (f == NULL)
        return ERROR_NOT_SUPPORTED;

    /* First line is the header:
       IP address  HW type  Flags  HW address  Mask  Device */
    if (fgets(line, sizeof line, f) == NULL) {
        fclose(f);
        return ERROR_BAD_NET_NAME;
    }

    while (!found && fgets(line, sizeof line, f) != NULL) {
        char ip[64], hwtype[32], hwaddr[128], mask[64], dev[64];
        unsigned int flags;
        struct in_addr addr;

        if (sscanf(line, "%63s %31s %x %127s %63s %63s",
                   ip, hwtype, &flags, hwaddr, mask, dev) != 6)
            continue;
        if (inet_pton(AF_INET, ip, &addr) != 1)
            continue;
        if (addr.s_addr != DestIP)
            continue;
        if (!(flags & ATF_COM))
            continue;
        if (parse_mac(hwaddr, mac))
            found = 1;
    }
    fclose(f);

    if (!found)
        return ERROR_BAD_NET_NAME;

    memcpy(pMacAddr, mac, 6);
    *PhyAddrLen = 6;
    return NO_ERROR;
}
