/*
 * Stand-in for the Windows user32/kernel32 entry points that MilaBex and FloormapVS import.
 * No Windows DLL exists here; Mono maps user32/kernel32 to this library (dllmap in the
 * <assembly>.config beside each assembly). Each call does nothing and returns a plain harmless
 * value; the QueryPerformance* pair returns the real monotonic clock.
 */
#include <stdint.h>
#include <time.h>

typedef int32_t BOOL;
typedef void *HANDLE;

/* user32 */
BOOL SetForegroundWindow(HANDLE hWnd) { return 1; }
HANDLE WindowFromPoint(int64_t point) { return 0; }
HANDLE GetSystemMenu(HANDLE hWnd, int32_t bRevert) { return 0; }
int32_t GetMenuItemCount(HANDLE hMenu) { return 0; }
BOOL DrawMenuBar(HANDLE hWnd) { return 1; }
int32_t RemoveMenu(HANDLE hMenu, int32_t nPosition, int32_t wFlags) { return 1; }
int64_t SetCursorPos(int64_t x, int64_t y) { return 1; }
/* No message waits in a queue this stand-in can see: 0 lets the polling loops call DoEvents. */
int32_t GetQueueStatus(int32_t flags) { return 0; }
int64_t SystemParametersInfoA(int64_t uAction, int64_t uParam, int64_t lpvParam, int64_t fuWinIni) { return 1; }

/* kernel32: the counter is in nanoseconds, so the frequency is 1e9 per second. */
int16_t QueryPerformanceCounter(int64_t *count)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    *count = (int64_t)ts.tv_sec * 1000000000 + ts.tv_nsec;
    return 1;
}

int16_t QueryPerformanceFrequency(int64_t *frequency)
{
    *frequency = 1000000000;
    return 1;
}

/* Fails, leaving the buffers untouched. */
int64_t GetVolumeInformationA(const char *root, char *volumeName, int64_t volumeNameSize, int64_t serial,
                              int64_t maxComponentLength, int64_t fsFlags, char *fsName, int64_t fsNameSize)
{
    return 0;
}

/* INVALID_HANDLE_VALUE: no file is opened or created. */
int64_t CreateFileA(const char *fileName, int64_t access, int64_t share, int64_t security,
                    int64_t disposition, int64_t flags, int64_t templateFile)
{
    return -1;
}

int64_t DeviceIoControl(int64_t device, int64_t code, const int16_t *inBuffer, int32_t inSize, int64_t outBuffer,
                        int64_t outSize, int32_t *bytesReturned, HANDLE overlapped)
{
    return 0;
}

int64_t CloseHandle(int64_t handle) { return 1; }

/* FILE_ATTRIBUTE_NORMAL: a plain file with no other attribute. */
int64_t GetFileAttributesA(const char *fileName) { return 0x80; }
