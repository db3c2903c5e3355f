/*
 * Stand-in for FTDI's D2XX driver (FTD2XX.DLL) and the DMS meters behind it, for machines
 * without the driver or a meter. It exports only the D2XX calls that src/Knihovna_USB.vb
 * declares, built as a shared library named FTD2XX.DLL.
 *
 * The devices come from the simulated USB devices file named by DMS_DEVICES, a line a device:
 *   description;type;serial number;firmware version;battery (4 hex digits);driver (1 or 0)
 * A device without its driver is not listed. Each listed device is a meter: it hears only what
 * is sent at the baud rate it listens at (230400 after power-on, 9600 after "b"), answers its
 * text commands, and on "R" restarts into an ADuC serial loader (AN-1074) with a code memory of
 * 0xF800 bytes. On U the loader saves that memory beside the devices file as SERIAL.bin.
 * The file is read anew, as a power-on, whenever DMS_DEVICES names another file.
 */
#include <math.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef uint32_t FT_HANDLE;
typedef uint32_t DWORD;
typedef int FT_STATUS;

enum { FT_OK, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND, FT_DEVICE_NOT_OPENED, FT_IO_ERROR };

#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_DESCRIPTION 2u
#define FT_PURGE_RX 1
#define CODE_MEMORY 0xF800
#define MAX_DEVICES 32
#define LOADER_CLOCK 12582912.0 /* the ADuC core clock that the loader's timer divides */

struct meter {
    char description[64], type[32], serial[32], version[16], battery[16];
    int open;
    double chip_baud, listens; /* what the host's chip is set to, what the meter listens at */
    int data_bits, stop_bits, parity;
    int loader;
    unsigned char received[600]; /* the command or packet being received */
    size_t received_len;
    unsigned char reply[512]; /* what the meter sent that the host has not read */
    size_t reply_len;
    unsigned char code[CODE_MEMORY];
};

static struct meter meters[MAX_DEVICES];
static int meter_count;
static char devices_file[4096];

static void field(char **rest, char *out, size_t size)
{
    char *end = strchr(*rest, ';');
    size_t len = end ? (size_t)(end - *rest) : strlen(*rest);
    snprintf(out, size, "%.*s", (int)len, *rest);
    *rest += end ? len + 1 : len;
}

/* Powers the meters of the devices file on, when DMS_DEVICES names another file than before. */
static void power_on(void)
{
    const char *path = getenv("DMS_DEVICES");
    if (!path || strcmp(path, devices_file) == 0)
        return;
    snprintf(devices_file, sizeof devices_file, "%s", path);
    meter_count = 0;
    FILE *file = fopen(path, "r");
    if (!file)
        return;
    char line[512], driver[8];
    while (meter_count < MAX_DEVICES && fgets(line, sizeof line, file)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0] == 0 || line[0] == '#')
            continue;
        struct meter *m = &meters[meter_count];
        memset(m, 0, sizeof *m);
        char *rest = line;
        field(&rest, m->description, sizeof m->description);
        field(&rest, m->type, sizeof m->type);
        field(&rest, m->serial, sizeof m->serial);
        field(&rest, m->version, sizeof m->version);
        field(&rest, m->battery, sizeof m->battery);
        field(&rest, driver, sizeof driver);
        if (strcmp(driver, "1") != 0)
            continue;
        m->listens = 230400;
        meter_count++;
    }
    fclose(file);
}

static struct meter *by_handle(FT_HANDLE handle)
{
    if (handle < 1 || handle > (FT_HANDLE)meter_count || !meters[handle - 1].open)
        return NULL;
    return &meters[handle - 1];
}

/* A byte crosses the line only when both ends run 8N1 at the same baud rate, within 3%. */
static int in_step(const struct meter *m)
{
    return m->data_bits == 8 && m->stop_bits == 0 && m->parity == 0 &&
           fabs(m->chip_baud - m->listens) <= m->listens * 0.03;
}

static void send(struct meter *m, const void *data, size_t len)
{
    if (in_step(m) && m->reply_len + len <= sizeof m->reply) {
        memcpy(m->reply + m->reply_len, data, len);
        m->reply_len += len;
    }
}

static void send_text(struct meter *m, const char *label, const char *value)
{
    char text[128];
    int len = snprintf(text, sizeof text, "%s%s\r", label, value);
    send(m, text, (size_t)len);
}

static void meter_command(struct meter *m, const char *command)
{
    if (strcmp(command, "b") == 0) {
        m->listens = 9600;
    } else if (strcmp(command, "I") == 0) {
        send_text(m, "FW: ", m->version);
    } else if (strcmp(command, "N") == 0) {
        send_text(m, "SN:", m->serial);
    } else if (strcmp(command, "T") == 0) {
        send_text(m, "", m->type);
    } else if (strcmp(command, "y") == 0) {
        send_text(m, "Battery level = ", m->battery);
    } else if (strcmp(command, "R") == 0) {
        m->loader = 1;
        m->listens = 9600;
    }
}

static void save_code(const struct meter *m)
{
    char path[4200];
    const char *slash = strrchr(devices_file, '/');
    int dir = slash ? (int)(slash - devices_file + 1) : 0;
    snprintf(path, sizeof path, "%.*s%s.bin", dir, devices_file, m->serial);
    FILE *file = fopen(path, "wb");
    if (file) {
        fwrite(m->code, 1, CODE_MEMORY, file);
        fclose(file);
    }
}

/* Runs a whole packet: 07 0E, count, command, data, checksum. A page of Q is 256 bytes longer
 * than its count byte says, since the count byte holds the number of data bytes modulo 256. */
static void loader_packet(struct meter *m, const unsigned char *p, size_t len)
{
    unsigned char sum = 0, ack = 0x06, nak = 0x07;
    for (size_t i = 2; i < len; i++)
        sum += p[i];
    char command = (char)p[3];
    size_t count = len - 4;
    if (sum != 0) {
        send(m, &nak, 1);
    } else if (command == 'C' && count == 1) {
        memset(m->code, 0xFF, CODE_MEMORY);
        send(m, &ack, 1);
    } else if (command == 'B' && count == 3 && (p[4] & 0x80)) {
        send(m, &ack, 1);
        m->listens = 2 * LOADER_CLOCK / ((1 << (p[4] & 7)) * (p[5] + 64.0));
    } else if (command == 'Q' && count == 258 && (p[4] + 1) * 256 <= CODE_MEMORY) {
        memcpy(m->code + p[4] * 256, p + 5, 256);
        send(m, &ack, 1);
    } else if (command == 'U' && count == 4) {
        send(m, &ack, 1);
        save_code(m);
        m->loader = 0;
        m->listens = 230400;
    } else {
        send(m, &nak, 1);
    }
}

static void loader_byte(struct meter *m, unsigned char byte)
{
    static const char id[] = "ADuC841        V2.00   \r\n";
    if (m->received_len == 0 && byte == 0x08) {
        send(m, id, sizeof id - 1);
        return;
    }
    m->received[m->received_len++] = byte;
    const unsigned char *p = m->received;
    if ((p[0] != 0x07) || (m->received_len > 1 && p[1] != 0x0E)) {
        m->received_len = 0;
        return;
    }
    if (m->received_len < 4)
        return;
    size_t whole = 4 + p[2] + (p[3] == 'Q' ? 256 : 0);
    if (m->received_len == whole) {
        loader_packet(m, p, whole);
        m->received_len = 0;
    }
}

static void meter_byte(struct meter *m, unsigned char byte)
{
    if (m->loader) {
        loader_byte(m, byte);
    } else if (byte == '\r') {
        m->received[m->received_len] = 0;
        m->received_len = 0;
        meter_command(m, (const char *)m->received);
    } else if (m->received_len < sizeof m->received - 1) {
        m->received[m->received_len++] = byte;
    }
}

FT_STATUS FT_ListDevices(void *arg1, void *arg2, DWORD flags)
{
    power_on();
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(DWORD *)arg1 = (DWORD)meter_count;
        return FT_OK;
    }
    DWORD index = (DWORD)(uintptr_t)arg1;
    if (!(flags & FT_LIST_BY_INDEX) || !(flags & FT_OPEN_BY_DESCRIPTION) || index >= (DWORD)meter_count)
        return FT_DEVICE_NOT_FOUND;
    strcpy((char *)arg2, meters[index].description);
    return FT_OK;
}

FT_STATUS FT_Open(int index, FT_HANDLE *handle)
{
    power_on();
    if (index < 0 || index >= meter_count)
        return FT_DEVICE_NOT_FOUND;
    struct meter *m = &meters[index];
    if (m->open)
        return FT_DEVICE_NOT_OPENED;
    m->open = 1;
    m->chip_baud = 9600;
    m->data_bits = 8;
    m->stop_bits = m->parity = 0;
    m->reply_len = 0;
    *handle = (FT_HANDLE)index + 1;
    return FT_OK;
}

FT_STATUS FT_Close(FT_HANDLE handle)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    m->open = 0;
    return FT_OK;
}

FT_STATUS FT_SetBaudRate(FT_HANDLE handle, DWORD baud)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    m->chip_baud = baud;
    return FT_OK;
}

FT_STATUS FT_SetDataCharacteristics(FT_HANDLE handle, unsigned char bits, unsigned char stop, unsigned char parity)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    m->data_bits = bits;
    m->stop_bits = stop;
    m->parity = parity;
    return FT_OK;
}

/* Nothing here waits, so the timeouts only need a valid handle. */
FT_STATUS FT_SetTimeouts(FT_HANDLE handle, DWORD read_timeout, DWORD write_timeout)
{
    (void)read_timeout;
    (void)write_timeout;
    return by_handle(handle) ? FT_OK : FT_INVALID_HANDLE;
}

FT_STATUS FT_Purge(FT_HANDLE handle, DWORD mask)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    if (mask & FT_PURGE_RX)
        m->reply_len = 0;
    return FT_OK;
}

FT_STATUS FT_Write(FT_HANDLE handle, const unsigned char *data, DWORD len, DWORD *written)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    if (in_step(m))
        for (DWORD i = 0; i < len; i++)
            meter_byte(m, data[i]);
    *written = len;
    return FT_OK;
}

/* Hands over what has come, at most len bytes; fewer is what a read timeout gives. */
FT_STATUS FT_Read(FT_HANDLE handle, unsigned char *data, DWORD len, DWORD *read)
{
    struct meter *m = by_handle(handle);
    if (!m)
        return FT_INVALID_HANDLE;
    DWORD n = len < m->reply_len ? len : (DWORD)m->reply_len;
    memcpy(data, m->reply, n);
    memmove(m->reply, m->reply + n, m->reply_len - n);
    m->reply_len -= n;
    *read = n;
    return FT_OK;
}
