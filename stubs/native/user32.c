/* Stand-in for the one Windows user32 call the program makes (frmEzbMsgBox: RegisterWindowMessageA).
   Each distinct name gets its own message number from 0xC000 up, the same number on every call. */
#include <string.h>

static char names[64][64];
static int count;

int RegisterWindowMessageA(const char *name)
{
    for (int i = 0; i < count; i++)
        if (strcmp(names[i], name) == 0) return 0xC000 + i;
    if (count == 64) return 0;
    strncpy(names[count], name, 63);
    return 0xC000 + count++;
}
