/* Stand-in for Kernel32.dll's two counter calls that App.Timing.HighResTimer makes:
   a monotonic counter in nanoseconds and its frequency. Mapped for this library only by the
   dllmap entries in src/App.config; setup builds it as stubs/libkernel32.so. */
#include <time.h>

int QueryPerformanceCounter(long long *counter)
{
    struct timespec now;
    if (clock_gettime(CLOCK_MONOTONIC, &now) != 0)
        return 0;
    *counter = (long long)now.tv_sec * 1000000000LL + now.tv_nsec;
    return 1;
}

int QueryPerformanceFrequency(long long *frequency)
{
    *frequency = 1000000000LL;
    return 1;
}
