/* Stand-in for EzDupliwin.dll (loaded by Mono as libEzDupliwin.so beside DD4.exe): the one call
 * the program makes, SystemReboot (declared as ShutdownSystem). It never shuts anything down: it
 * records the request as a line in shutdown-requests.log under $DD4_DATA (default /tmp/dd4sim)
 * and answers 0, which the program takes as success (1 means the shutdown failed). */
#include <stdio.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <time.h>

#define EXPORT __attribute__((visibility("default")))

EXPORT int SystemReboot(int timeout, int ask_user, int reboot)
{
    const char *dir = getenv("DD4_DATA");
    char path[4096];
    if (!dir || !*dir) dir = "/tmp/dd4sim";
    mkdir(dir, 0777);
    snprintf(path, sizeof path, "%s/shutdown-requests.log", dir);
    FILE *f = fopen(path, "a");
    if (!f) return 1;
    time_t t = time(NULL);
    char ts[32];
    strftime(ts, sizeof ts, "%Y-%m-%d %H:%M:%S", localtime(&t));
    fprintf(f, "%s %s timeout=%d ask=%d\n", ts, reboot ? "reboot" : "shutdown", timeout, ask_user != 0);
    fclose(f);
    return 0;
}
