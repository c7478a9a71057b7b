/*
 * Stand-in for kernel32.dll's IsDebuggerPresent, which Mono lacks off Windows. The wizard's
 * NativeMethods reaches it through the dllmap line in its App.config; the wizard's build compiles
 * this file into libkernel32.so beside SplitWizard.exe. It answers from /proc/self/status: a
 * non-zero TracerPid means a debugger is attached.
 */
#include <stdio.h>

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
