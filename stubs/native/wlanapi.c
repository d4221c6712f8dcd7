/* Stand-in for wlanapi.dll (Windows' Native Wifi API): the Wi-Fi adapter cannot be had here.
 * The connected SSIDs come from the environment variable WLAN_CONNECTED_SSIDS, one SSID per line;
 * unset or empty means no connected interface. Each SSID is one connected interface. The
 * structures have the layouts of the real API. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define WLAN_CURRENT_CONNECTION 7
#define WLAN_CONNECTED 1
#define MAX_INTERFACES 16

typedef struct { uint32_t uSSIDLength; unsigned char ucSSID[32]; } DOT11_SSID;

typedef struct {
    unsigned char InterfaceGuid[16];
    uint16_t strInterfaceDescription[256];
    int32_t isState;
} WLAN_INTERFACE_INFO;

typedef struct {
    uint32_t dwNumberOfItems;
    uint32_t dwIndex;
    WLAN_INTERFACE_INFO InterfaceInfo[];
} WLAN_INTERFACE_INFO_LIST;

typedef struct {
    DOT11_SSID dot11Ssid;
    int32_t dot11BssType;
    unsigned char dot11Bssid[6];
    int32_t dot11PhyType;
    uint32_t uDot11PhyIndex;
    uint32_t wlanSignalQuality;
    uint32_t ulRxRate;
    uint32_t ulTxRate;
} WLAN_ASSOCIATION_ATTRIBUTES;

typedef struct {
    int32_t bSecurityEnabled;
    int32_t bOneXEnabled;
    int32_t dot11AuthAlgorithm;
    int32_t dot11CipherAlgorithm;
} WLAN_SECURITY_ATTRIBUTES;

typedef struct {
    int32_t isState;
    int32_t wlanConnectionMode;
    uint16_t strProfileName[256];
    WLAN_ASSOCIATION_ATTRIBUTES wlanAssociationAttributes;
    WLAN_SECURITY_ATTRIBUTES wlanSecurityAttributes;
} WLAN_CONNECTION_ATTRIBUTES;

/* Splits WLAN_CONNECTED_SSIDS into at most MAX_INTERFACES SSIDs; returns how many. */
static int connected_ssids(char ssids[MAX_INTERFACES][33])
{
    const char *setting = getenv("WLAN_CONNECTED_SSIDS");
    int count = 0;
    while (setting && *setting && count < MAX_INTERFACES) {
        size_t length = strcspn(setting, "\n");
        if (length > 0) {
            size_t kept = length > 32 ? 32 : length;
            memcpy(ssids[count], setting, kept);
            ssids[count][kept] = '\0';
            count++;
        }
        setting += length;
        if (*setting == '\n') setting++;
    }
    return count;
}

static void put_text(uint16_t *target, const char *text)
{
    while (*text) *target++ = (unsigned char)*text++;
}

uint32_t WlanOpenHandle(uint32_t version, void *reserved, uint32_t *negotiatedVersion, void **clientHandle)
{
    (void)reserved;
    *negotiatedVersion = version;
    *clientHandle = malloc(1);
    return 0;
}

uint32_t WlanCloseHandle(void *clientHandle, void *reserved)
{
    (void)reserved;
    free(clientHandle);
    return 0;
}

uint32_t WlanEnumInterfaces(void *clientHandle, void *reserved, WLAN_INTERFACE_INFO_LIST **interfaceList)
{
    char ssids[MAX_INTERFACES][33];
    int count = connected_ssids(ssids);
    (void)clientHandle; (void)reserved;
    WLAN_INTERFACE_INFO_LIST *list = calloc(1, sizeof(WLAN_INTERFACE_INFO_LIST) + count * sizeof(WLAN_INTERFACE_INFO));
    list->dwNumberOfItems = count;
    for (int index = 0; index < count; index++) {
        list->InterfaceInfo[index].InterfaceGuid[0] = (unsigned char)(index + 1);
        put_text(list->InterfaceInfo[index].strInterfaceDescription, "Stand-in wireless adapter");
        list->InterfaceInfo[index].isState = WLAN_CONNECTED;
    }
    *interfaceList = list;
    return 0;
}

uint32_t WlanQueryInterface(void *clientHandle, const unsigned char *interfaceGuid, int32_t opcode, void *reserved,
                            uint32_t *dataSize, void **data, int32_t *opcodeValueType)
{
    char ssids[MAX_INTERFACES][33];
    int count = connected_ssids(ssids);
    int index = interfaceGuid[0] - 1;
    (void)clientHandle; (void)reserved;
    if (opcode != WLAN_CURRENT_CONNECTION) return 50;          /* ERROR_NOT_SUPPORTED */
    if (index < 0 || index >= count) return 0x80342001;        /* ERROR_NDIS_DOT11_MEDIA_IN_USE: not connected */
    WLAN_CONNECTION_ATTRIBUTES *connection = calloc(1, sizeof(WLAN_CONNECTION_ATTRIBUTES));
    connection->isState = WLAN_CONNECTED;
    put_text(connection->strProfileName, ssids[index]);
    connection->wlanAssociationAttributes.dot11Ssid.uSSIDLength = (uint32_t)strlen(ssids[index]);
    memcpy(connection->wlanAssociationAttributes.dot11Ssid.ucSSID, ssids[index], strlen(ssids[index]));
    *dataSize = sizeof(WLAN_CONNECTION_ATTRIBUTES);
    *data = connection;
    *opcodeValueType = 0;
    return 0;
}

void WlanFreeMemory(void *memory)
{
    free(memory);
}
