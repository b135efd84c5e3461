/*
 * user32.c - stand-in for the Windows DLL user32.dll, for running GENEVA under
 * Mono on Linux. Built as libuser32.so (see build.sh); Mono loads it for
 * Declare ... Lib "user32" / DllImport("user32") when it sits beside the .exe.
 *
 * Only the one function the client calls is provided:
 *   BOOL GetInputState(void)  - always 0: no mouse or keyboard input is
 *   reported as waiting, so the callers simply skip Application.DoEvents().
 */

#define EXPORT __attribute__((visibility("default")))

EXPORT int GetInputState(void)
{
    return 0;
}
