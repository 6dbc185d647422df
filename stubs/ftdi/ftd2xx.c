/* Stand-in for FTDI's FTD2XX.DLL with an AVR chip on the adapter's pins, loaded by Mono through
 * the dllmap in FanduineW1.exe.config.
 * Adapters: ftd2xx-devices.txt in the current folder, one a line: "<serial number> <part>", part
 * being ATmega88, ATmega88P, ATmega168, ATmega168P, ATmega328P or ATtiny85, or "none" for an
 * adapter with no chip that answers; with no adapter at all, listing
 * fails with FT_DEVICE_NOT_FOUND, as with no adapter plugged in; an adapter not closed yet
 * refuses to open again. The chip's fuses, lock, flash and
 * EEPROM are kept in <serial number>.chip in the same folder, written as soon as a write to the
 * chip completes, so a later run reads them back.
 * Synchronous bit-bang: each written byte sets the output pins; the byte read back for it is the
 * pin state sampled just before, with MISO (D3) driven by the chip. The chip decodes low-voltage
 * serial programming from RST (D7) low, SCK (D5) rising edges and MOSI (D6). */
#include <stdint.h>
#include <stdio.h>
#include <string.h>

#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_DEVICE_NOT_OPENED 3
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u

#define PIN_PWR 0x01
#define PIN_MISO 0x08
#define PIN_SCK 0x20
#define PIN_MOSI 0x40
#define PIN_RST 0x80

struct chip {
    unsigned char sig[3], lfuse, hfuse, efuse, lock;
    unsigned char flash[32768], eeprom[1024];
};

static struct chip chip;
static char serial_open[16], device_part[16];
static int is_open;
static unsigned char pins = 0xFF, mask;
static unsigned char rx[65536];
static int rx_len;
/* serial programming state */
static int enabled, bitcount, bytepos, page_words, dirty;
static unsigned char in_byte, cmd[4], out[4];
static int load_addr[256], load_hi[256], load_val[256], loads;

static int read_devices(char serials[][16], char parts[][16], int max)
{
    FILE *f = fopen("ftd2xx-devices.txt", "r");
    int n = 0;
    if (!f)
        return 0;
    while (n < max && fscanf(f, "%15s %15s", serials[n], parts[n]) == 2)
        n++;
    fclose(f);
    return n;
}

int FT_ListDevices(void *arg1, void *arg2, unsigned int flags)
{
    char serials[8][16], parts[8][16];
    int count = read_devices(serials, parts, 8);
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

static void chip_path(char *path)
{
    snprintf(path, 64, "%s.chip", serial_open);
}

/* The parts a chip can be, with their signature and flash page size in words. */
static const struct part { const char *name; unsigned char sig[3]; int page_words; } known_parts[] = {
    {"ATmega88", {0x1E, 0x93, 0x0A}, 32}, {"ATmega88P", {0x1E, 0x93, 0x0F}, 32},
    {"ATmega168", {0x1E, 0x94, 0x06}, 64}, {"ATmega168P", {0x1E, 0x94, 0x0B}, 64},
    {"ATmega328P", {0x1E, 0x95, 0x0F}, 64}, {"ATtiny85", {0x1E, 0x93, 0x0B}, 32}};

static const struct part *find_part(const char *name)
{
    for (unsigned i = 0; i < sizeof known_parts / sizeof known_parts[0]; i++)
        if (strcmp(known_parts[i].name, name) == 0)
            return &known_parts[i];
    return NULL;
}

static void new_chip(const struct part *part)
{
    memset(&chip, 0xFF, sizeof chip);
    if (part)
        memcpy(chip.sig, part->sig, 3);
    /* factory fuses */
    chip.lfuse = 0x62;
    chip.hfuse = 0xD9;
}

static void save_chip(void)
{
    char path[64];
    chip_path(path);
    FILE *f = fopen(path, "wb");
    if (f) {
        fwrite(&chip, sizeof chip, 1, f);
        fclose(f);
    }
    dirty = 0;
}

static int open_serial(const char *serial)
{
    char serials[8][16], parts[8][16], path[64];
    if (is_open && strcmp(serial_open, serial) == 0)
        return FT_DEVICE_NOT_OPENED; /* already open, as the driver refuses a second open */
    int count = read_devices(serials, parts, 8);
    for (int i = 0; i < count; i++) {
        if (strcmp(serials[i], serial) == 0) {
            strcpy(serial_open, serial);
            strcpy(device_part, parts[i]);
            const struct part *part = find_part(parts[i]);
            page_words = part ? part->page_words : 32;
            chip_path(path);
            FILE *f = fopen(path, "rb");
            if (!f || fread(&chip, sizeof chip, 1, f) != 1)
                new_chip(part);
            if (f)
                fclose(f);
            is_open = 1;
            rx_len = 0;
            return FT_OK;
        }
    }
    return FT_DEVICE_NOT_FOUND;
}

int FT_OpenEx(const char *serial, int flags, int *handle)
{
    int status = open_serial(serial);
    *handle = status == FT_OK ? 1 : 0;
    return status;
}

int FT_Open(int index, int *handle)
{
    char serials[8][16], parts[8][16];
    int count = read_devices(serials, parts, 8);
    if (index < 0 || index >= count)
        return FT_DEVICE_NOT_FOUND;
    return FT_OpenEx(serials[index], 1, handle);
}

int FT_Close(int handle)
{
    if (!is_open)
        return FT_INVALID_HANDLE;
    save_chip();
    is_open = 0;
    return FT_OK;
}

int FT_ResetDevice(int handle) { return is_open ? FT_OK : FT_INVALID_HANDLE; }
int FT_SetBaudRate(int handle, int baud) { return is_open ? FT_OK : FT_INVALID_HANDLE; }
int FT_SetUSBParameters(int handle, int in, int out) { return is_open ? FT_OK : FT_INVALID_HANDLE; }

int FT_SetBitMode(int handle, unsigned char new_mask, unsigned char mode)
{
    if (!is_open)
        return FT_INVALID_HANDLE;
    mask = new_mask;
    return FT_OK;
}

int FT_GetBitMode(int handle, unsigned char *value)
{
    *value = pins;
    return is_open ? FT_OK : FT_INVALID_HANDLE;
}

int FT_Purge(int handle, int which)
{
    rx_len = 0;
    return is_open ? FT_OK : FT_INVALID_HANDLE;
}

static unsigned char read_result(void)
{
    int addr = cmd[1] << 8 | cmd[2];
    switch (cmd[0]) {
    case 0x30: return chip.sig[cmd[2] & 3];
    case 0x50: return cmd[1] == 0x08 ? chip.efuse : chip.lfuse;
    case 0x58: return cmd[1] == 0x08 ? chip.hfuse : chip.lock;
    case 0x20: return chip.flash[(addr * 2) & 0x7FFF];
    case 0x28: return chip.flash[(addr * 2 + 1) & 0x7FFF];
    case 0xA0: return chip.eeprom[addr & 0x3FF];
    case 0xF0: return 0; /* ready */
    default: return cmd[2];
    }
}

static void execute(void)
{
    int addr = cmd[1] << 8 | cmd[2];
    if (cmd[0] == 0xAC && cmd[1] == 0x53) {
        enabled = 1;
        return;
    }
    if (!enabled)
        return;
    if (cmd[0] == 0xAC || cmd[0] == 0x4C || cmd[0] == 0xC2 || cmd[0] == 0xC0)
        dirty = 1;
    if (cmd[0] == 0xAC) {
        switch (cmd[1]) {
        case 0x80: memset(chip.flash, 0xFF, sizeof chip.flash); memset(chip.eeprom, 0xFF, sizeof chip.eeprom); break;
        case 0xA0: chip.lfuse = cmd[3]; break;
        case 0xA8: chip.hfuse = cmd[3]; break;
        case 0xA4: chip.efuse = cmd[3]; break;
        case 0xE0: chip.lock = cmd[3]; break;
        }
    } else if ((cmd[0] == 0x40 || cmd[0] == 0x48 || cmd[0] == 0xC1) && loads < 256) {
        load_addr[loads] = addr;
        load_hi[loads] = cmd[0] == 0x48 ? 1 : cmd[0] == 0xC1 ? 2 : 0;
        load_val[loads++] = cmd[3];
    } else if (cmd[0] == 0x4C || cmd[0] == 0xC2) {
        for (int i = 0; i < loads; i++) {
            if (load_hi[i] == 2) /* EEPROM pages are 4 bytes: the load gives the byte in the page */
                chip.eeprom[((addr & ~3) | (load_addr[i] & 3)) & 0x3FF] = load_val[i];
            else /* flash loads give the word in the page */
                chip.flash[(((addr & ~(page_words - 1)) | (load_addr[i] & (page_words - 1))) * 2 + load_hi[i]) & 0x7FFF] = load_val[i];
        }
        loads = 0;
    } else if (cmd[0] == 0xC0) {
        chip.eeprom[addr & 0x3FF] = cmd[3];
    }
}

/* High-voltage serial programming (ATtiny85), active while the adapter's mask leaves SDO (D5)
 * an input: 11-bit frames clocked by SCI (D2) rising edges, a start bit, SDI (D6) and SII (D3)
 * MSB first, two stop bits. SDO shows the byte a read instruction prepared in the frame before,
 * MSB after the start edge, and is high (ready) between frames. */
#define PIN_SCI 0x04
#define PIN_SII 0x08
#define PIN_SDO 0x20
static int hv_pos, hv_cmd, hv_addr_lo, hv_addr_hi, hv_data_lo, hv_data_hi;
static unsigned char hv_sdi, hv_sii, hv_out, hv_next;

static void hv_process(void)
{
    int addr = hv_addr_hi << 8 | hv_addr_lo;
    if (hv_sii == 0x6D || hv_sii == 0x64 || hv_sii == 0x74 || hv_sii == 0x66)
        dirty = 1;
    switch (hv_sii) {
    case 0x4C: hv_cmd = hv_sdi; break;
    case 0x0C: hv_addr_lo = hv_sdi; break;
    case 0x1C: hv_addr_hi = hv_sdi; break;
    case 0x2C: hv_data_lo = hv_sdi; break;
    case 0x3C: hv_data_hi = hv_sdi; break;
    case 0x7D: /* latch a word into the page buffer */
        if (loads < 255) {
            load_addr[loads] = hv_addr_lo; load_hi[loads] = 0; load_val[loads++] = hv_data_lo;
            load_addr[loads] = hv_addr_lo; load_hi[loads] = 1; load_val[loads++] = hv_data_hi;
        }
        break;
    case 0x6D: if (hv_cmd == 0x11) chip.eeprom[addr & 0x3FF] = hv_data_lo; break;
    case 0x64:
        if (hv_cmd == 0x80) {
            memset(chip.flash, 0xFF, sizeof chip.flash);
            memset(chip.eeprom, 0xFF, sizeof chip.eeprom);
        } else if (hv_cmd == 0x10) {
            for (int i = 0; i < loads; i++)
                chip.flash[(((hv_addr_hi << 8) | load_addr[i]) * 2 + load_hi[i]) & 0x7FFF] = load_val[i];
            loads = 0;
        } else if (hv_cmd == 0x40)
            chip.lfuse = hv_data_lo;
        break;
    case 0x74: if (hv_cmd == 0x40) chip.hfuse = hv_data_lo; break;
    case 0x66: if (hv_cmd == 0x40) chip.efuse = hv_data_lo; break;
    case 0x68:
        hv_next = hv_cmd == 0x02 ? chip.flash[(addr * 2) & 0x7FFF] : hv_cmd == 0x03 ? chip.eeprom[addr & 0x3FF]
                : hv_cmd == 0x04 ? chip.lfuse : hv_cmd == 0x08 ? chip.sig[hv_addr_lo & 3] : 0;
        break;
    case 0x78: hv_next = hv_cmd == 0x02 ? chip.flash[(addr * 2 + 1) & 0x7FFF] : chip.lock; break;
    case 0x7A: hv_next = chip.hfuse; break;
    case 0x6A: hv_next = chip.efuse; break;
    }
}

static unsigned char sdo(void)
{
    if (hv_pos == 0)
        return PIN_SDO; /* ready */
    int bit = hv_pos - 1;
    return bit <= 7 && ((hv_out >> (7 - bit)) & 1) ? PIN_SDO : 0;
}

static void hv_apply(unsigned char old)
{
    if ((old & PIN_SCI) || !(pins & PIN_SCI))
        return;
    if (hv_pos >= 1 && hv_pos <= 8) {
        hv_sdi = (unsigned char)(hv_sdi << 1 | ((pins & PIN_MOSI) ? 1 : 0));
        hv_sii = (unsigned char)(hv_sii << 1 | ((pins & PIN_SII) ? 1 : 0));
    }
    if (++hv_pos == 11) {
        hv_process();
        hv_pos = 0;
        hv_out = hv_next;
        hv_next = 0;
    }
}

/* The chip shows bit k of its output byte while SCK is low before, and high after, rising edge k. */
static unsigned char miso(void)
{
    if (strcmp(device_part, "none") == 0)
        return PIN_MISO;
    unsigned char byte = out[bytepos];
    int bit = bitcount;
    if (pins & PIN_SCK) {
        bit = bitcount - 1;
        if (bitcount == 0) {
            byte = out[(bytepos + 3) & 3];
            bit = 7;
        }
    }
    return (byte >> (7 - bit)) & 1 ? PIN_MISO : 0;
}

static void apply(unsigned char value)
{
    unsigned char old = pins;
    pins = (unsigned char)((value & mask) | (pins & ~mask));
    if (!(mask & PIN_SDO)) {
        hv_apply(old);
        return;
    }
    if ((pins & PIN_RST) || (pins & PIN_PWR)) {
        /* not in programming mode: the next instruction starts afresh */
        enabled = bitcount = bytepos = 0;
        memset(out, 0, sizeof out);
        return;
    }
    if (!(old & PIN_SCK) && (pins & PIN_SCK)) {
        in_byte = (unsigned char)(in_byte << 1 | ((pins & PIN_MOSI) ? 1 : 0));
        if (++bitcount == 8) {
            cmd[bytepos] = in_byte;
            bitcount = 0;
            bytepos = (bytepos + 1) & 3;
            if (bytepos == 1 || bytepos == 2)
                out[bytepos] = cmd[bytepos - 1];
            else if (bytepos == 3)
                out[3] = read_result();
            else {
                execute();
                out[0] = 0;
            }
        }
    }
}

int FT_Write(int handle, unsigned char *buffer, int size, int *written)
{
    if (!is_open)
        return FT_INVALID_HANDLE;
    for (int i = 0; i < size; i++) {
        if (rx_len < (int)sizeof rx)
            rx[rx_len++] = !(mask & PIN_SDO) ? (unsigned char)((pins & ~PIN_SDO) | sdo())
                                             : (unsigned char)((pins & ~PIN_MISO) | miso());
        apply(buffer[i]);
    }
    if (dirty)
        save_chip();
    *written = size;
    return FT_OK;
}

int FT_Read(int handle, unsigned char *buffer, int size, int *count)
{
    if (!is_open)
        return FT_INVALID_HANDLE;
    int n = size < rx_len ? size : rx_len;
    memcpy(buffer, rx, n);
    memmove(rx, rx + n, rx_len - n);
    rx_len -= n;
    *count = n;
    return FT_OK;
}
