/*
 * Stand-in for Windows' HID stack and the USB devices attached to it, for running the
 * configuration tool under Mono on Linux. It is not a driver and talks to no hardware.
 * It exports the kernel32, HID.dll, setupapi and user32 functions that the program declares,
 * with Windows' meanings, sizes (BOOL, DWORD and ULONG are 32-bit) and layouts.
 *
 * ADMITTO_HID_DEVICES names the list of attached devices, read again at each enumeration and
 * at each open; one device a line (blank lines and lines starting with ';' are skipped):
 *   path vendorID productID usagePage usage inputReportLength outputReportLength
 * IDs and usages in hex, lengths in decimal.
 * ADMITTO_HID_REPORTS names the file that each Output report, closed handle and withdrawn
 * notification handle is appended to (standard error when unset).
 */
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef int32_t BOOL;
typedef uint32_t DWORD;
typedef uint32_t ULONG;
typedef int32_t LONG;
typedef uint16_t USHORT;
typedef void *HANDLE;

typedef struct { uint32_t Data1; uint16_t Data2, Data3; uint8_t Data4[8]; } GUID;

typedef struct { ULONG Size; USHORT VendorID, ProductID, VersionNumber; } HIDD_ATTRIBUTES;

typedef struct {
    USHORT Usage, UsagePage, InputReportByteLength, OutputReportByteLength, FeatureReportByteLength;
    USHORT Reserved[17];
    USHORT NumberLinkCollectionNodes, NumberInputButtonCaps, NumberInputValueCaps,
        NumberInputDataIndices, NumberOutputButtonCaps, NumberOutputValueCaps,
        NumberOutputDataIndices, NumberFeatureButtonCaps, NumberFeatureValueCaps,
        NumberFeatureDataIndices;
} HIDP_CAPS;

typedef struct { DWORD cbSize; GUID InterfaceClassGuid; DWORD Flags; uintptr_t Reserved; } SP_DEVICE_INTERFACE_DATA;
typedef struct { DWORD cbSize; char DevicePath[1]; } SP_DEVICE_INTERFACE_DETAIL_DATA_A;
typedef struct { DWORD dbcc_size, dbcc_devicetype, dbcc_reserved; GUID dbcc_classguid; char dbcc_name[1]; } DEV_BROADCAST_DEVICEINTERFACE_A;

#define INVALID_HANDLE_VALUE ((HANDLE)(intptr_t)-1)
#define GENERIC_READ 0x80000000u
#define GENERIC_WRITE 0x40000000u
#define DIGCF_DEVICEINTERFACE 0x10
#define DBT_DEVTYP_DEVICEINTERFACE 5
#define DEVICE_NOTIFY_WINDOW_HANDLE 0
#define HIDP_STATUS_SUCCESS 0x00110000
#define HIDP_STATUS_INVALID_PREPARSED_DATA ((LONG)0xC0110001)
#define FIRST_HANDLE 0x100
#define MAX_HANDLES 256
#define MAX_NOTIFICATIONS 64

static const GUID hid_guid = {0x4D1E55B2, 0xF16F, 0x11CF, {0x88, 0xCB, 0x00, 0x11, 0x11, 0x00, 0x00, 0x30}};

typedef struct {
    char path[512];
    unsigned vendor, product, usage_page, usage, input_length, output_length;
} device;

typedef struct { int open; DWORD access; device dev; ULONG input_buffers; } open_file;

static open_file files[MAX_HANDLES];
static intptr_t notifications[MAX_NOTIFICATIONS];
static intptr_t next_notification = 0x5000;

/* Reads the device list; returns how many devices it holds, up to max. */
static int read_devices(device *list, int max)
{
    const char *name = getenv("ADMITTO_HID_DEVICES");
    FILE *f = name ? fopen(name, "r") : NULL;
    char line[1024];
    int n = 0;
    if (!f)
        return 0;
    while (n < max && fgets(line, sizeof line, f)) {
        device *d = &list[n];
        if (line[0] == ';')
            continue;
        if (sscanf(line, "%511s %x %x %x %x %u %u", d->path, &d->vendor, &d->product,
                   &d->usage_page, &d->usage, &d->input_length, &d->output_length) == 7)
            n++;
    }
    fclose(f);
    return n;
}

static int find_device(const char *path, device *found)
{
    device list[MAX_HANDLES];
    int n = read_devices(list, MAX_HANDLES);
    for (int i = 0; i < n; i++)
        if (strcmp(list[i].path, path) == 0) {
            if (found)
                *found = list[i];
            return 1;
        }
    return 0;
}

static void report(const char *fmt, const char *text)
{
    const char *name = getenv("ADMITTO_HID_REPORTS");
    FILE *f = name ? fopen(name, "a") : stderr;
    if (!f)
        return;
    fprintf(f, fmt, text);
    if (f != stderr)
        fclose(f);
}

/* The program holds handles as 32-bit Integers: only the low 32 bits count. */
static open_file *file_of(HANDLE h)
{
    int32_t i = (int32_t)(intptr_t)h - FIRST_HANDLE;
    return i >= 0 && i < MAX_HANDLES && files[i].open ? &files[i] : NULL;
}

static int is_system_input(const device *d)
{
    return d->usage_page == 1 && (d->usage == 2 || d->usage == 6);
}

/* kernel32 */

HANDLE CreateFileA(const char *name, DWORD access, DWORD share, void *security, DWORD disposition,
                   DWORD flags, HANDLE template_file)
{
    device d;
    (void)share; (void)security; (void)disposition; (void)flags; (void)template_file;
    if (!name || !find_device(name, &d))
        return INVALID_HANDLE_VALUE;
    if ((access & (GENERIC_READ | GENERIC_WRITE)) && is_system_input(&d))
        return INVALID_HANDLE_VALUE;
    for (int i = 0; i < MAX_HANDLES; i++)
        if (!files[i].open) {
            files[i] = (open_file){1, access, d, 32};
            return (HANDLE)(intptr_t)(FIRST_HANDLE + i);
        }
    return INVALID_HANDLE_VALUE;
}

BOOL CloseHandle(HANDLE h)
{
    open_file *f = file_of(h);
    char text[600];
    if (!f)
        return 0;
    f->open = 0;
    snprintf(text, sizeof text, "%d %s", (int)(intptr_t)h, f->dev.path);
    report("closed %s\n", text);
    return 1;
}

/* HID.dll */

void HidD_GetHidGuid(GUID *guid)
{
    *guid = hid_guid;
}

BOOL HidD_GetAttributes(HANDLE h, HIDD_ATTRIBUTES *attributes)
{
    open_file *f = file_of(h);
    if (!f)
        return 0;
    attributes->VendorID = (USHORT)f->dev.vendor;
    attributes->ProductID = (USHORT)f->dev.product;
    attributes->VersionNumber = 0x0100;
    return 1;
}

BOOL HidD_GetPreparsedData(HANDLE h, HIDP_CAPS **preparsed)
{
    open_file *f = file_of(h);
    HIDP_CAPS *caps;
    if (!f || !(caps = calloc(1, sizeof *caps)))
        return 0;
    caps->Usage = (USHORT)f->dev.usage;
    caps->UsagePage = (USHORT)f->dev.usage_page;
    caps->InputReportByteLength = (USHORT)f->dev.input_length;
    caps->OutputReportByteLength = (USHORT)f->dev.output_length;
    *preparsed = caps;
    return 1;
}

LONG HidP_GetCaps(HIDP_CAPS *preparsed, HIDP_CAPS *capabilities)
{
    if (!preparsed)
        return HIDP_STATUS_INVALID_PREPARSED_DATA;
    *capabilities = *preparsed;
    return HIDP_STATUS_SUCCESS;
}

BOOL HidD_FreePreparsedData(HIDP_CAPS *preparsed)
{
    free(preparsed);
    return preparsed != NULL;
}

BOOL HidD_SetNumInputBuffers(HANDLE h, ULONG count)
{
    open_file *f = file_of(h);
    if (!f || count < 2)
        return 0;
    f->input_buffers = count;
    return 1;
}

BOOL HidD_GetNumInputBuffers(HANDLE h, ULONG *count)
{
    open_file *f = file_of(h);
    if (!f)
        return 0;
    *count = f->input_buffers;
    return 1;
}

BOOL HidD_FlushQueue(HANDLE h)
{
    return file_of(h) != NULL;
}

BOOL HidD_SetOutputReport(HANDLE h, const unsigned char *buffer, ULONG length)
{
    open_file *f = file_of(h);
    char text[600 + 3 * 256];
    size_t used;
    if (!f || !(f->access & GENERIC_WRITE) || !find_device(f->dev.path, NULL))
        return 0;
    used = (size_t)snprintf(text, 600, "%s", f->dev.path);
    for (ULONG i = 0; i < length && i < 256; i++)
        used += (size_t)sprintf(text + used, " %02X", buffer[i]);
    report("%s\n", text);
    return 1;
}

/* setupapi: a device information set is the list of paths read at the call. */

typedef struct { int count; device devices[MAX_HANDLES]; } device_info_set;

HANDLE SetupDiGetClassDevsA(const GUID *class_guid, const char *enumerator, HANDLE parent, DWORD flags)
{
    device_info_set *set = calloc(1, sizeof *set);
    (void)enumerator; (void)parent;
    if (!set)
        return INVALID_HANDLE_VALUE;
    if ((flags & DIGCF_DEVICEINTERFACE) && class_guid && memcmp(class_guid, &hid_guid, sizeof hid_guid) == 0)
        set->count = read_devices(set->devices, MAX_HANDLES);
    return set;
}

BOOL SetupDiEnumDeviceInterfaces(device_info_set *set, void *info, const GUID *class_guid, DWORD index,
                                 SP_DEVICE_INTERFACE_DATA *data)
{
    (void)info;
    if (!set || (HANDLE)set == INVALID_HANDLE_VALUE || index >= (DWORD)set->count
        || data->cbSize != sizeof *data)
        return 0;
    data->InterfaceClassGuid = *class_guid;
    data->Flags = 1; /* SPINT_ACTIVE */
    data->Reserved = index + 1;
    return 1;
}

BOOL SetupDiGetDeviceInterfaceDetailA(device_info_set *set, SP_DEVICE_INTERFACE_DATA *data,
                                      SP_DEVICE_INTERFACE_DETAIL_DATA_A *detail, DWORD size,
                                      DWORD *required, void *info)
{
    const char *path;
    DWORD needed;
    (void)info;
    if (!set || data->Reserved < 1 || data->Reserved > (uintptr_t)set->count)
        return 0;
    path = set->devices[data->Reserved - 1].path;
    needed = (DWORD)(offsetof(SP_DEVICE_INTERFACE_DETAIL_DATA_A, DevicePath) + strlen(path) + 1);
    if (required)
        *required = needed;
    if (!detail || size < needed || detail->cbSize != sizeof *detail)
        return 0;
    strcpy(detail->DevicePath, path);
    return 1;
}

BOOL SetupDiDestroyDeviceInfoList(device_info_set *set)
{
    if (!set || (HANDLE)set == INVALID_HANDLE_VALUE)
        return 0;
    free(set);
    return 1;
}

/* user32 */

HANDLE RegisterDeviceNotificationA(HANDLE recipient, DEV_BROADCAST_DEVICEINTERFACE_A *filter, DWORD flags)
{
    if (!recipient || !filter || flags != DEVICE_NOTIFY_WINDOW_HANDLE
        || filter->dbcc_devicetype != DBT_DEVTYP_DEVICEINTERFACE
        || filter->dbcc_size < offsetof(DEV_BROADCAST_DEVICEINTERFACE_A, dbcc_name))
        return NULL;
    for (int i = 0; i < MAX_NOTIFICATIONS; i++)
        if (!notifications[i])
            return (HANDLE)(notifications[i] = next_notification++);
    return NULL;
}

BOOL UnregisterDeviceNotification(HANDLE h)
{
    char text[32];
    for (int i = 0; i < MAX_NOTIFICATIONS; i++)
        if (h && notifications[i] == (intptr_t)h) {
            notifications[i] = 0;
            snprintf(text, sizeof text, "%ld", (long)(intptr_t)h);
            report("unregistered %s\n", text);
            return 1;
        }
    return 0;
}
