/* Stand-in for FTDI's FTD2XX.DLL, loaded by Mono through the dllmap in FanduineW1.exe.config.
 * So far it offers the adapter list: the adapters are the serial numbers listed one a line in
 * ftd2xx-devices.txt in the current folder, written by the tester; with none, listing fails
 * with FT_DEVICE_NOT_FOUND, as with no adapter plugged in. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>

#define FT_OK 0
#define FT_DEVICE_NOT_FOUND 2
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u

static int read_devices(char serials[][16], int max)
{
    FILE *f = fopen("ftd2xx-devices.txt", "r");
    int n = 0;
    if (!f)
        return 0;
    while (n < max && fscanf(f, "%15s", serials[n]) == 1)
        n++;
    fclose(f);
    return n;
}

int FT_ListDevices(void *arg1, void *arg2, unsigned int flags)
{
    char serials[8][16];
    int count = read_devices(serials, 8);
    if (count == 0)
        return FT_DEVICE_NOT_FOUND;
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(int *)arg1 = count;
        return FT_OK;
    }
    if (flags & FT_LIST_BY_INDEX) {
        int index = (int)(intptr_t)arg1;
        if (index < 0 || index >= count)
            return FT_DEVICE_NOT_FOUND;
        strcpy((char *)arg2, serials[index]);
        return FT_OK;
    }
    return FT_DEVICE_NOT_FOUND;
}
