/* Stand-in for the four kernel32.dll file-mapping calls that FanduinaSFTemp uses, mapped for
 * Mono by the dllmap in the program's config: a named file mapping is the POSIX shared-memory
 * object of that name (/dev/shm/<name>), opened read-only. A handle is the descriptor + 1. */
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <unistd.h>

void *OpenFileMapping(int access, int inherit, const char *name)
{
    char path[256];
    snprintf(path, sizeof path, "/%s", name);
    int fd = shm_open(path, O_RDONLY, 0);
    return fd < 0 ? NULL : (void *)(intptr_t)(fd + 1);
}

static size_t view_size;

void *MapViewOfFile(void *mapping, int access, int offset_high, int offset_low, int size)
{
    void *view = mmap(NULL, size, PROT_READ, MAP_SHARED, (int)(intptr_t)mapping - 1, 0);
    view_size = size;
    return view == MAP_FAILED ? NULL : view;
}

int UnmapViewOfFile(void *view)
{
    return munmap(view, view_size) == 0;
}

int CloseHandle(void *handle)
{
    return close((int)(intptr_t)handle - 1) == 0;
}
