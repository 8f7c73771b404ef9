/*
 * Stand-in for the Windows API (kernel32) under Mono: the two functions PMComm declares,
 * Sleep and GetTickCount, built as libkernel32.so. VB's Long is 64-bit, so both take or
 * return a 64-bit integer.
 */
#include <stdint.h>
#include <time.h>

void Sleep(int64_t dwMilliseconds)
{
    struct timespec ts;

    ts.tv_sec = dwMilliseconds / 1000;
    ts.tv_nsec = (dwMilliseconds % 1000) * 1000000L;
    nanosleep(&ts, NULL);
}

/* Milliseconds from a monotonic clock. */
int64_t GetTickCount(void)
{
    struct timespec ts;

    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (int64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}
