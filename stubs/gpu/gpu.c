/* Stand-in for NVIDIA's nvsulib32.dll/nvsulib64.dll (GetGpuTemperatureDll) and AMD's display
 * library atiadlxx.dll (ADL), mapped for Mono by the dllmap in the program's config. The cards
 * are the ones described to the WMI stand-in in <temp folder>/WMI/root/cimv2/Win32_VideoController:
 * each object's AdapterCompatibility says whose it is, and its Temperature=61 line (degrees
 * Celsius) is what the card's sensor reads. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

enum { NVIDIA, AMD };

/* Temperature of the index-th card of the vendor; returns 0 when there is no such card. */
static int card(int vendor, int index, double *temperature)
{
    char path[512], line[512], compat[256] = "";
    double temp = -1000;
    const char *tmp = getenv("TMPDIR");
    snprintf(path, sizeof path, "%s/WMI/root/cimv2/Win32_VideoController", tmp && *tmp ? tmp : "/tmp");
    FILE *f = fopen(path, "r");
    if (!f)
        return 0;
    for (int end = 0; !end;) {
        end = !fgets(line, sizeof line, f);
        char *p = line + strspn(line, " \t"), *q;
        if (end || *p == '\n' || *p == '\r') {
            int ours = vendor == NVIDIA ? !strcasecmp(compat, "NVIDIA")
                : !strcasecmp(compat, "ATI Technologies Inc.") || !strcmp(compat, "Advanced Micro Devices, Inc.");
            if (ours && temp > -1000 && index-- == 0) {
                *temperature = temp;
                fclose(f);
                return 1;
            }
            compat[0] = 0;
            temp = -1000;
        } else if (!strncasecmp(p, "AdapterCompatibility", 20) && (q = strchr(p, '"')) && strrchr(p, '"') > q) {
            snprintf(compat, sizeof compat, "%.*s", (int)(strrchr(p, '"') - q - 1), q + 1);
        } else if (!strncasecmp(p, "Temperature", 11) && (q = strchr(p, '='))) {
            temp = atof(q + 1 + strspn(q + 1, " \""));
        }
    }
    fclose(f);
    return 0;
}

/* NVIDIA: the first card's core temperature in the first argument; 0 on success. */
unsigned int GetGpuTemperatureDll(unsigned int *core, unsigned int *memory, unsigned int *fan)
{
    double t;
    if (!card(NVIDIA, 0, &t))
        return 1;
    *core = (unsigned int)t;
    return 0;
}

/* ADL: status 0 is ADL_OK, -1 ADL_ERR; temperatures in millidegrees. */
typedef struct { int iSize; int iTemperature; } ADLTemperature;

static int adapters(void)
{
    double t;
    int n = 0;
    while (card(AMD, n, &t))
        n++;
    return n;
}

int ADL_Main_Control_Create(void *(*alloc)(int), int enumConnected) { return adapters() > 0 ? 0 : -1; }
int ADL_Main_Control_Destroy(void) { return 0; }
int ADL_Adapter_NumberOfAdapters_Get(int *count) { *count = adapters(); return 0; }
int ADL_Adapter_Active_Get(int index, int *status)
{
    double t;
    *status = card(AMD, index, &t);
    return 0;
}

int ADL_Overdrive5_Temperature_Get(int index, int thermalController, ADLTemperature *temperature)
{
    double t;
    if (!card(AMD, index, &t))
        return -1;
    temperature->iTemperature = (int)(t * 1000);
    return 0;
}
