/*
 * Stands in for oobsmfc.dll, the program's native helper library (005_CALVATRA/src/MFC.vb):
 * the machine's physical memory, and the FireWire camera driver installation calls, which have
 * no driver to install here.
 */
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

/* No FireWire camera or driver exists on this machine, so installing fails. */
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

short GetInfoBC10x(int *nCameraExists, int *nDriverExists, int *nDriverExistsForCamera, int *nError)
{
    *nCameraExists = 0;
    *nDriverExists = 0;
    *nDriverExistsForCamera = 0;
    *nError = OPH_NO_ERROR;
    return 1;
}

/* Administrator rights: the effective user is root. */
short CheckAdmin(void)
{
    return geteuid() == 0 ? 1 : 0;
}
