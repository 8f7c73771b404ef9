/*
 * Stand-in for the Windows API (kernel32) under Mono: the two functions PMComm declares,
 * Sleep and GetTickCount, built as libkernel32.so. Both take or return a DWORD,
 * an unsigned 32-bit integer.
 */
#include <stdint.h>
#include <time.h>

void Sleep(uint32_t dwMilliseconds)
{
    struct timespec ts;

    ts.tv_sec = dwMilliseconds / 1000;
    ts.tv_nsec = (dwMilliseconds % 1000) * 1000000L;
    nanosleep(&ts, NULL);
}

/* Milliseconds from a monotonic clock; wraps as the DWORD does. */
uint32_t GetTickCount(void)
{
    struct timespec ts;

    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint32_t)((uint64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}
