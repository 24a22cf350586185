/* Stand-in for the four kernel32.dll functions that Trial declares (Windows DLLs can't be had
 * here). Built by src/ToonIt.vbproj as libkernel32.so beside ToonIt.exe, where Mono finds it. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>

/* Non-zero when a tracer (a debugger) is attached, read from TracerPid in /proc/self/status. */
int IsDebuggerPresent(void)
{
    char line[256];
    int tracer = 0;
    FILE *status = fopen("/proc/self/status", "r");
    if (status == NULL)
        return 0;
    while (fgets(line, sizeof line, status) != NULL)
        if (sscanf(line, "TracerPid: %d", &tracer) == 1)
            break;
    fclose(status);
    return tracer != 0;
}

/* "kernel32" gives this library itself; any other name is opened as it is. */
void *LoadLibraryA(const char *name)
{
    Dl_info self;
    if (strcasecmp(name, "kernel32") == 0 || strcasecmp(name, "kernel32.dll") == 0) {
        if (dladdr((void *)IsDebuggerPresent, &self) == 0)
            return NULL;
        name = self.dli_fname;
    }
    return dlopen(name, RTLD_NOW);
}

void *GetProcAddress(void *module, const char *name)
{
    return dlsym(module, name);
}

int FreeLibrary(void *module)
{
    return dlclose(module) == 0;
}
