/* Stand-in for the Windows CE DLLs coredll.dll and aygshell.dll, mapped for Mono by dllmap.
   PlaySound stands for the sound device; CreateProcess reports what it was asked to start;
   the rest answer as a device with no focus, nothing captured, no gesture and no handle to
   close would. */
#include <stdio.h>

int PlaySound(const void *sound, void *module, unsigned flags) { return 1; }

int CreateProcess(const char *image, const char *cmdline, void *pa, void *ta, int inherit,
                  int flags, void *env, void *dir, void *startup, void *procinfo)
{
    printf("CreateProcess: %s %s\n", image, cmdline);
    fflush(stdout);
    return 1;
}

int CloseHandle(int handle) { return 1; }
void *GetFocus(void) { return 0; }
void *GetCapture(void) { return 0; }
void *SetCapture(void *hwnd) { return 0; }
unsigned SHRecognizeGesture(void *info) { return 0; }
