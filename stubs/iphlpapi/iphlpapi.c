/*
 * STAND-IN for Windows' iphlpapi.dll SendARP, built as libiphlpapi.so for Mono.
 * An address of this machine gets the MAC of its adapter without anything being sent. For any
 * other address a datagram prompts the kernel to resolve it, and the kernel's neighbour table
 * (/proc/net/arp) is read for a short while: 0 and the MAC when the host answered, else
 * ERROR_BAD_NET_NAME (67).
 */
#include <arpa/inet.h>
#include <ifaddrs.h>
#include <linux/if_packet.h>
#include <netinet/in.h>
#include <stdio.h>
#include <string.h>
#include <sys/socket.h>
#include <unistd.h>

#define ERROR_BAD_NET_NAME 67

static int local_mac(unsigned int dest, unsigned char *mac)
{
    struct ifaddrs *list, *a, *p;
    int found = 0;
    if (getifaddrs(&list) != 0)
        return 0;
    for (a = list; a && !found; a = a->ifa_next)
        if (a->ifa_addr && a->ifa_addr->sa_family == AF_INET &&
            ((struct sockaddr_in *)a->ifa_addr)->sin_addr.s_addr == dest) {
            found = 1;
            memset(mac, 0, 6);
            for (p = list; p; p = p->ifa_next)
                if (p->ifa_addr && p->ifa_addr->sa_family == AF_PACKET && strcmp(p->ifa_name, a->ifa_name) == 0)
                    memcpy(mac, ((struct sockaddr_ll *)p->ifa_addr)->sll_addr, 6);
        }
    freeifaddrs(list);
    return found;
}

static int neighbour_mac(const char *ip, unsigned char *mac)
{
    char line[256], addr[64], hw[64];
    unsigned int flags, m[6];
    int found = 0;
    FILE *f = fopen("/proc/net/arp", "r");
    if (!f)
        return 0;
    while (!found && fgets(line, sizeof line, f))
        if (sscanf(line, "%63s %*s %x %63s", addr, &flags, hw) == 3 && strcmp(addr, ip) == 0 && (flags & 2) &&
            sscanf(hw, "%x:%x:%x:%x:%x:%x", &m[0], &m[1], &m[2], &m[3], &m[4], &m[5]) == 6) {
            for (int i = 0; i < 6; i++)
                mac[i] = (unsigned char)m[i];
            found = 1;
        }
    fclose(f);
    return found;
}

int SendARP(unsigned int DestIP, unsigned int SrcIP, void *pMacAddr, unsigned int *PhyAddrLen)
{
    unsigned char mac[6];
    struct in_addr in = { DestIP };
    char ip[INET_ADDRSTRLEN];
    (void)SrcIP;
    inet_ntop(AF_INET, &in, ip, sizeof ip);
    int found = local_mac(DestIP, mac);
    if (!found) {
        struct sockaddr_in to = { .sin_family = AF_INET, .sin_port = htons(9), .sin_addr = in };
        int s = socket(AF_INET, SOCK_DGRAM, 0);
        if (s >= 0) {
            sendto(s, "", 0, 0, (struct sockaddr *)&to, sizeof to);
            close(s);
        }
        for (int tries = 0; tries < 20 && !(found = neighbour_mac(ip, mac)); tries++)
            usleep(50000);
    }
    if (!found || *PhyAddrLen < 6)
        return ERROR_BAD_NET_NAME;
    memcpy(pMacAddr, mac, 6);
    *PhyAddrLen = 6;
    return 0;
}
