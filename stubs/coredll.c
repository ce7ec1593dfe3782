/* Stand-in for the one call the program makes into coredll.dll, the Windows CE system
 * library of the phone: KernelIoControl with IOCTL_HAL_GET_DEVICEID. Mono loads it as
 * libcoredll.so from beside DeviceApplication1.exe. The device ID comes from this
 * machine's /etc/machine-id: its first half as the preset ID, its second as the platform ID.
 * errno carries the error code, which Mono hands to Marshal.GetLastWin32Error. */
#include <errno.h>
#include <stdio.h>
#include <string.h>

#define IOCTL_HAL_GET_DEVICEID 0x01010054
#define ERROR_NOT_SUPPORTED 50
#define ERROR_INSUFFICIENT_BUFFER 122

static void put32(unsigned char *p, int v) { memcpy(p, &v, 4); }

int KernelIoControl(int code, void *in, int in_size, unsigned char *out, int out_size, int *returned)
{
    unsigned char id[16];
    unsigned int byte;
    int i, needed = 20 + (int)sizeof id;
    FILE *f = code == IOCTL_HAL_GET_DEVICEID ? fopen("/etc/machine-id", "r") : NULL;

    for (i = 0; f && i < (int)sizeof id && fscanf(f, "%2x", &byte) == 1; i++)
        id[i] = (unsigned char)byte;
    if (f)
        fclose(f);
    if (i < (int)sizeof id) {
        errno = ERROR_NOT_SUPPORTED;
        return 0;
    }
    if (out_size < needed) {
        if (out && out_size >= 4)
            put32(out, needed);
        errno = ERROR_INSUFFICIENT_BUFFER;
        return 0;
    }
    /* DEVICE_ID: dwSize, dwPresetIDOffset, dwPresetIDBytes, dwPlatformIDOffset, dwPlatformIDBytes. */
    put32(out, needed);
    put32(out + 4, 20);
    put32(out + 8, 8);
    put32(out + 12, 28);
    put32(out + 16, 8);
    memcpy(out + 20, id, sizeof id);
    if (returned)
        *returned = needed;
    return 1;
}
