/* Stand-in for the two Kernel32.dll functions that HiResPerformanceTimer (011_OrdersClientTS) calls: the performance
   counter on the machine's monotonic clock, counted in nanoseconds. The part's build compiles it into libkernel32.so,
   and OrdersClientTS.dll.config maps Kernel32.dll to it under Mono. */
#include <stdint.h>
#include <time.h>

int64_t QueryPerformanceCounter(uint64_t *lpPerformanceCount)
{
	struct timespec now;

	if (clock_gettime(CLOCK_MONOTONIC, &now) != 0)
		return 0;
	*lpPerformanceCount = (uint64_t)now.tv_sec * 1000000000u + (uint64_t)now.tv_nsec;
	return 1;
}

int64_t QueryPerformanceFrequency(uint64_t *lpFrequency)
{
	*lpFrequency = 1000000000u;
	return 1;
}
