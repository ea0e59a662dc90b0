/*
 * Stands in for oobsmfc.dll, the program's native helper library (005_CALVATRA/src/MFC.vb):
 * the machine's physical memory, and the FireWire (BC10x) camera driver calls. The BC101's driver
 * here is its capture library beside this one (libpgrflycapture.so), and the camera is what that
 * library finds on the bus. No driver can be installed on this machine, so installing fails.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>
#include <unistd.h>
#include <stdint.h>

/* Physical memory in bytes, clamped to what a 32-bit result can hold. */
uint32_t TotalPhysicalMemory(void)
{
    unsigned long long bytes = (unsigned long long)sysconf(_SC_PHYS_PAGES) * (unsigned long long)sysconf(_SC_PAGESIZE);
    return bytes > 0xFFFFFFFFull ? 0xFFFFFFFFu : (uint32_t)bytes;
}

#define OPH_NO_ERROR 0
#define OPH_FAILED 2

/* No driver can be installed on this machine. */
short InstallBC10x(int *nError)
{
    *nError = OPH_FAILED;
    return 0;
}

short ReInstallBC10x(void *hWnd, int *nError)
{
    (void)hWnd;
    *nError = OPH_FAILED;
    return 0;
}

/* The driver exists when the capture library loads; the camera exists when that library finds one
   on the bus, and as the camera is seen only through it, the driver is then the camera's. */
short GetInfoBC10x(int *nCameraExists, int *nDriverExists, int *nDriverExistsForCamera, int *nError)
{
    Dl_info self;
    char path[4096];
    const char *slash;
    void *lib;
    int (*busCameraCount)(unsigned int *);
    unsigned int count = 0;
    *nCameraExists = 0;
    *nDriverExists = 0;
    *nDriverExistsForCamera = 0;
    *nError = OPH_NO_ERROR;
    if (dladdr((void *)GetInfoBC10x, &self) == 0)
    {
        *nError = OPH_FAILED;
        return 0;
    }
    slash = strrchr(self.dli_fname, '/');
    snprintf(path, sizeof path, "%.*slibpgrflycapture.so", slash ? (int)(slash - self.dli_fname + 1) : 0, self.dli_fname);
    lib = dlopen(path, RTLD_NOW);
    if (lib == NULL)
        return 1;
    *nDriverExists = 1;
    busCameraCount = (int (*)(unsigned int *))dlsym(lib, "flycaptureBusCameraCount");
    if (busCameraCount != NULL && busCameraCount(&count) == 0 && count > 0)
        *nCameraExists = *nDriverExistsForCamera = 1;
    dlclose(lib);
    return 1;
}

/* Administrator rights: the effective user is root. */
short CheckAdmin(void)
{
    return geteuid() == 0 ? 1 : 0;
}
