/* Stand-in for CloseHandle of the Windows kernel32 library, which Mono cannot find on Linux (its own
   config maps "kernel32.dll" into the runtime, so the page names the library "kernel32"). The only
   handles the page closes are the tokens of advapi32.c's LogonUser, which are uids and hold nothing
   open, so closing one always succeeds. */
#include <stdint.h>

int CloseHandle(intptr_t handle)
{
    return 1;
}
