/* Stand-in for the device library EzImage.dll (loaded by Mono as libEzImage.so beside DD4.exe).
 *
 * It simulates the disks and DupliDisk units listed in a small text file (path in $DD4_UNITS,
 * default stubs/units.txt beside the program's bin folder). Each disk and each unit channel is
 * backed by a small file under $DD4_DATA (default /tmp/dd4sim), made on first use, which stands
 * for its contents. Every unit keeps its configuration buffer (saved beside those files, so a
 * saved setting is what the next read returns), and the library builds its array, rebuild status,
 * rebuild error log and channel logs from the unit's state. A rebuild or duplication runs by the
 * wall clock (each unit's rebuild_seconds, or $DD4_REBUILD_SECONDS when set) and really copies the
 * channel files; disk copy and image backup really copy files. A unit refuses the command named in
 * $DD4_REFUSE.
 *
 * The member offsets handed out by the Get*MemberOffset functions are this stand-in's own layout,
 * chosen so that what the program decodes is what it saves (see the layout notes below).
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <pthread.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/time.h>
#include <time.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

/* ---- codes shared with the program ------------------------------------------------------- */

/* UtilityCommandErrorCodes (Global_Enums.vb): the unit's own error byte. */
enum {
    ERR_UTIL_CMD_FAILED = 3, ERR_UTIL_CMD_NOT_SUPPORTED = 4, ERR_UTIL_SUBCMD_NOT_SUPPORTED = 5,
    ERR_UTIL_SUBCMD_INVALID = 6, ERR_UTIL_HOST_NO_FW = 7, ERR_UTIL_INVALID_DRIVE_PATH = 8,
    ERR_UTIL_COMM_FAILUE = 14, ERR_UTIL_CMD_ABORTED = 16, ERR_UTIL_INVALID_SIG_BYTES = 22,
    ERR_UTIL_PLOG_EMPTY = 23, ERR_UTIL_TARGET_DEVICE_CAP_TOOSMALL = 32,
    ERR_UTIL_MIRROR_HARDWARE_NOT_PRESENT = 33, ERR_UTIL_INVALID_FW_IMAGE_SIZE = 44
};
/* Disk copy: EzImageStatus.DuplicationComletedSuccesfully (Global_Enums.vb) on success; a failure
 * is one of the error codes that the program words for it (ModuleFuncs.vb GetErrorMessage). */
enum { ST_TARGET_SMALL = 4, ST_ABORTED = 18, ST_SAME_HANDLE = 1, ST_BAD_SOURCE = 12, ST_BAD_BACKUP = 11,
       ST_DUPLICATION_DONE = 21 };
/* EzImageErrorCodes (EzImage.vb), for image backup. */
enum { IMG_OK = 0, IMG_ERR_OPEN = 2, IMG_ERR_CREATE = 7, IMG_BAD_SOURCE = 12, IMG_ABORTED = 18 };

/* RebuildSubCommand (Global_Enums.vb) and the status query the program sends as (11,15). */
enum { RB_CONFIRM = 0, RB_EXECUTE = 1, RB_CANCEL = 2, RB_STATUS = 15 };
/* ReBuildStates: Rebuild.IdealMode 0, RebuildInProgress 1. ReBuildSubStatus: 0, 2, 4. */
enum { RBS_STANDBY = 0, RBS_RUNNING = 1 };
enum { RBSUB_COMPLETED = 0, RBSUB_BAD_SECTORS = 2, RBSUB_ABORTED = 4 };
#define CMD_CLEAR_LOGS 22 /* CommandSet.CLEAR_LOGS */

/* ---- layouts ------------------------------------------------------------------------------ */

/* Configuration buffer (513 bytes): 5A A5 at 0, product code word at 2, type text 4..19,
 * serial 20..35, firmware words 36 (base), 38 (base FPGA), 40 (upgrade), 42 (upgrade FPGA),
 * general block of 15 words at 48, startup block of 34 bytes at 80, duplicator type at 114,
 * information block at 120, channel blocks of 32 bytes at 160 + 32 * channel, A5 5A at 510. */
#define CFG_SIZE 513
#define CFG_TYPE 4
#define CFG_SERIAL 20
#define CFG_BASEFW 36
#define CFG_BASEFPGA 38
#define CFG_UPFW 40
#define CFG_UPFPGA 42
#define G 48  /* ArrayType, PowerMode, RebuildReleaseTime, RebuildType, RebuildTimeOut, WatchDog,
                 HostType, RejectLevel, ReadLoadShering, Udma, Mdma, BuzzerControl, BeepOn,
                 BeepOff, BuzzerStatus: one word each */
#define S 80  /* the startup bytes in the order UpdateStartupOptions reads them */
#define CFG_DUPTYPE 114
#define CFG_INFO 120
#define CFG_CHANNEL 160
/* ConfigurationMemberInfo 0..26: each single-byte field that a tab saves sits where that tab's
 * loader reads it (e.g. 12 BuzzerControl = general word 11, 13 = startup +10, 16 = startup +12). */
static const int cfg_member[27] = {
    0, 2, S, CFG_INFO, G, CFG_TYPE, CFG_SERIAL, CFG_BASEFW, CFG_BASEFPGA, CFG_UPFW, CFG_UPFPGA,
    S + 18, G + 22, S + 10, S + 4, S + 3, S + 12, S + 31, G + 14, G + 4, S + 16, S + 17, G + 18,
    S + 14, G + 6, S + 23, CFG_DUPTYPE };

/* Array buffer (513 bytes): 5A A5 at 0; from 8 the 18 array bytes (ArrayType, SubArrayType,
 * channels, active, primary, mirrored, spare, backup, status, not-used sub status, identical,
 * mirror, auto rebuild, auto scan, rebuild status, sub status, source, target); logical capacity
 * at 32 (8 bytes); status LED at 40; channel blocks of 96 bytes at 64 + 96 * channel:
 * service/status/mounted at +0, LED at +3, capacity at +8, model (40, byte pairs swapped) at +16,
 * serial (20, swapped) at +56. */
#define ARR_ATTR 8
#define ARR_LOGICAL 32
#define ARR_STATUSLED 40
#define ARR_CHANNEL 64
#define ARR_CHSIZE 96

/* Utility buffer (the rebuild/duplication status block and the serial command block):
 * "BRIRELIA" at 0; UtilityMemberInfo 0..24 from 8; the serial fields (DD4_UTILTIY_BUFFER, member
 * numbers 32..41) from 64. */
static const int util_member[25] = {
    8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 24, 28, 29, 30, 32, 36, 40, 44, 52, 60, 61, 62 };
static const int util_serial_member[10] = { 72, 76, 80, 70, 88, 96, 40, 64, 66, 68 };
#define U_COMMAND 10
#define U_SUBCOMMAND 11
#define U_STATUS 16
#define U_SUBSTATUS 17
#define U_LASTCMD 18
#define U_LASTSUB 19
#define U_SOURCE 29
#define U_TARGETS 30
#define U_START 32
#define U_PERCENT 40
#define U_LBA 44
#define U_TOTAL 52
#define U_PARTS 60
#define U_PART 61
#define U_RBSTATUS 62
#define U_DATASIZE 64
#define U_MARKER 66
#define U_HOSTCMD 68
#define U_ERROR 70
#define U_STEP 88
#define U_STEPS 96

/* Device information block (GetDeviceInformation): OS index at 2, bus type at 3, the members of
 * EzImage.DeviceInfo_ at fixed places, system disk flag at 212, DupliDisk flag at 213 followed by
 * the transfer protocol byte. GetDeviceMemberOffset hands out place + 4, as the program reads
 * every member at GetDeviceMemberOffset(n) - 4. */
#define DEVINFO_LEN 256
static const int dev_member[21] = {
    0, 3, 4, 5, 6, 7, 8, 16, 24, 28, 68, 108, 128, 136, 144, 148, 164, 180, 196, 212, 213 };

/* Swap-device property buffer: "DD4PROP" then one 32-byte text field per SwapSepecific member. */
#define PROP_FIELD(m) (8 + 32 * (m))
#define PROP_MEMBERS 24

/* ---- state -------------------------------------------------------------------------------- */

enum { KIND_DISK, KIND_RAID1, KIND_DUPLICATOR, KIND_EZCOPY };
enum { CH_OK, CH_FAILED, CH_MISSING };
#define MAXDEV 16
#define MAXCH 3
#define LOGMAX 200

typedef struct {
    unsigned char rec[16]; /* time (4), event, register, LBA (8), blocks (2) */
} LogRec;

typedef struct {
    char model[41], serial[21];
    uint64_t blocks;
    int state;
    char file[PATH_MAX];
    int nlog;
    LogRec log[LOGMAX];
} Channel;

typedef struct {
    int kind;
    char name[64], model[41], vendor[41], serial[21], rev[9];
    uint64_t blocks, data_bytes;
    int bus, system, boot, removable, swap, partitions, protocol, host, subtype, product;
    unsigned fw, fpga;
    char letters[27];
    char dir[PATH_MAX], file[PATH_MAX];
    /* unit */
    char unit_serial[17], type[15];
    int nch, active;
    Channel ch[MAXCH];
    unsigned char config[CFG_SIZE];
    int rebuild_seconds, errors_cfg;
    int rb_state, rb_sub, rb_cmd, rb_src, rb_parts, rb_pct, identical, buzzer;
    unsigned rb_targets;
    double rb_start, rb_secs;
    uint64_t rb_done, rb_total;
    int errlog_valid;
    unsigned char errlog[4097];
} Dev;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Dev devs[MAXDEV];
static int ndev = -1;
static char data_dir[PATH_MAX];
static volatile int cancel_request;
static int log_data, log_errors;
static char log_path[PATH_MAX], mount_log_path[PATH_MAX];
static int mount_logging;
static unsigned char props[1025];
static int props_valid;

/* ---- helpers ------------------------------------------------------------------------------ */

static double now(void)
{
    struct timeval tv;
    gettimeofday(&tv, NULL);
    return tv.tv_sec + tv.tv_usec / 1e6;
}

static void put16(unsigned char *b, int off, unsigned v) { b[off] = v & 0xFF; b[off + 1] = (v >> 8) & 0xFF; }
static void put32(unsigned char *b, int off, uint32_t v) { for (int i = 0; i < 4; i++) b[off + i] = (v >> (8 * i)) & 0xFF; }
static void put64(unsigned char *b, int off, uint64_t v) { for (int i = 0; i < 8; i++) b[off + i] = (v >> (8 * i)) & 0xFF; }
static unsigned get16(const unsigned char *b, int off) { return b[off] | (b[off + 1] << 8); }

static uint32_t hash(const char *s)
{
    uint32_t h = 2166136261u;
    while (*s) { h ^= (unsigned char)*s++; h *= 16777619u; }
    return h;
}

static void mkdirs(const char *path)
{
    char tmp[PATH_MAX];
    snprintf(tmp, sizeof tmp, "%s", path);
    for (char *p = tmp + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(tmp, 0777); *p = '/'; }
    mkdir(tmp, 0777);
}

/* A path from the program may use backslashes or a drive letter: "E:\x" is taken as the folder
 * drive-E/x under the data folder. */
static void native_path(const char *in, char *out, size_t n)
{
    char tmp[PATH_MAX];
    snprintf(tmp, sizeof tmp, "%s", in ? in : "");
    for (char *p = tmp; *p; p++) if (*p == '\\') *p = '/';
    if (isalpha((unsigned char)tmp[0]) && tmp[1] == ':')
        snprintf(out, n, "%s/drive-%c%s%s", data_dir, toupper((unsigned char)tmp[0]),
                 tmp[2] == '/' ? "" : "/", tmp + 2);
    else
        snprintf(out, n, "%s", tmp);
}

static void lib_log(int failed, const char *fmt, ...)
    __attribute__((format(printf, 2, 3)));
static void lib_log(int failed, const char *fmt, ...)
{
    if (!log_path[0] || !(log_data || (failed && log_errors))) return;
    char dir[PATH_MAX], file[PATH_MAX + 16];
    snprintf(dir, sizeof dir, "%s/EzImage", log_path);
    mkdirs(dir);
    snprintf(file, sizeof file, "%s/EzImage.log", dir);
    FILE *f = fopen(file, "a");
    if (!f) return;
    time_t t = time(NULL);
    char ts[32];
    strftime(ts, sizeof ts, "%Y-%m-%d %H:%M:%S", localtime(&t));
    fprintf(f, "%s ", ts);
    va_list ap;
    va_start(ap, fmt);
    vfprintf(f, fmt, ap);
    va_end(ap);
    fputc('\n', f);
    fclose(f);
}

static void save_settings(void)
{
    char file[PATH_MAX + 32];
    mkdirs(data_dir);
    snprintf(file, sizeof file, "%s/library-settings.txt", data_dir);
    FILE *f = fopen(file, "w");
    if (!f) return;
    fprintf(f, "LogData=%d\nLogErrors=%d\nLogFilePath=%s\nMountDriverLogging=%d\nMountDriverLogPath=%s\n",
            log_data, log_errors, log_path, mount_logging, mount_log_path);
    fclose(f);
}

/* ---- units file --------------------------------------------------------------------------- */

static uint64_t parse_size(const char *v)
{
    char *end;
    double x = strtod(v, &end);
    switch (toupper((unsigned char)*end)) {
    case 'K': x *= 1e3; break;
    case 'M': x *= 1e6; break;
    case 'G': x *= 1e9; break;
    case 'T': x *= 1e12; break;
    }
    return (uint64_t)x;
}

static int parse_bus(const char *v)
{
    static const char *names[] = { "", "scsi", "atapi", "ata", "1394", "ssa", "fibre", "usb", "raid" };
    for (int i = 1; i < 9; i++) if (!strcasecmp(v, names[i])) return i;
    return atoi(v);
}

static void set_key(Dev *d, const char *k, const char *v)
{
#define STR(field) snprintf(d->field, sizeof d->field, "%s", v)
    if (!strncmp(k, "ch", 2) && isdigit((unsigned char)k[2]) && k[3] == '.') {
        int c = k[2] - '0';
        if (c >= MAXCH) return;
        Channel *ch = &d->ch[c];
        if (c + 1 > d->nch) d->nch = c + 1;
        const char *f = k + 4;
        if (!strcmp(f, "model")) snprintf(ch->model, sizeof ch->model, "%s", v);
        else if (!strcmp(f, "serial")) snprintf(ch->serial, sizeof ch->serial, "%s", v);
        else if (!strcmp(f, "capacity")) ch->blocks = parse_size(v) / 512;
        else if (!strcmp(f, "state"))
            ch->state = !strcmp(v, "failed") ? CH_FAILED : !strcmp(v, "missing") ? CH_MISSING : CH_OK;
        return;
    }
    if (!strcmp(k, "name")) STR(name);
    else if (!strcmp(k, "model")) STR(model);
    else if (!strcmp(k, "vendor")) STR(vendor);
    else if (!strcmp(k, "serial")) { STR(serial); snprintf(d->unit_serial, sizeof d->unit_serial, "%s", v); }
    else if (!strcmp(k, "rev")) STR(rev);
    else if (!strcmp(k, "type")) STR(type);
    else if (!strcmp(k, "letters")) STR(letters);
    else if (!strcmp(k, "capacity")) d->blocks = parse_size(v) / 512;
    else if (!strcmp(k, "data")) d->data_bytes = parse_size(v);
    else if (!strcmp(k, "bus")) d->bus = parse_bus(v);
    else if (!strcmp(k, "partitions")) d->partitions = atoi(v);
    else if (!strcmp(k, "protocol")) d->protocol = atoi(v);
    else if (!strcmp(k, "host")) d->host = atoi(v);
    else if (!strcmp(k, "product")) d->subtype = (int)strtol(v, NULL, 0);
    else if (!strcmp(k, "firmware")) d->fw = (unsigned)strtoul(v, NULL, 16);
    else if (!strcmp(k, "fpga")) d->fpga = (unsigned)strtoul(v, NULL, 16);
    else if (!strcmp(k, "rebuild_seconds")) d->rebuild_seconds = atoi(v);
    else if (!strcmp(k, "errors")) d->errors_cfg = atoi(v);
    else if (!strcmp(k, "system")) d->system = 1;
    else if (!strcmp(k, "boot")) d->boot = 1;
    else if (!strcmp(k, "removable")) d->removable = 1;
    else if (!strcmp(k, "swap")) d->swap = 1;
#undef STR
}

/* One device per line: a kind word, then key=value words (double quotes keep spaces). */
static void parse_line(char *line)
{
    char *words[64];
    int n = 0;
    char *p = line;
    while (*p && n < 64) {
        while (isspace((unsigned char)*p)) p++;
        if (!*p || *p == '#') break;
        char *w = p, *o = p;
        int q = 0;
        while (*p && (q || !isspace((unsigned char)*p))) {
            if (*p == '"') { q = !q; p++; continue; }
            *o++ = *p++;
        }
        if (*p) p++;
        *o = 0;
        words[n++] = w;
    }
    if (n == 0 || ndev >= MAXDEV) return;
    Dev *d = &devs[ndev];
    memset(d, 0, sizeof *d);
    if (!strcmp(words[0], "disk")) d->kind = KIND_DISK;
    else if (!strcmp(words[0], "raid1")) d->kind = KIND_RAID1;
    else if (!strcmp(words[0], "duplicator")) d->kind = KIND_DUPLICATOR;
    else if (!strcmp(words[0], "ezcopy")) d->kind = KIND_EZCOPY;
    else return;
    d->data_bytes = 4000000;
    d->partitions = 1;
    d->host = 1;
    d->fw = 0x1200;
    d->fpga = 0x2100;
    d->rebuild_seconds = 20;
    snprintf(d->rev, sizeof d->rev, "SIM1");
    for (int i = 1; i < n; i++) {
        char *eq = strchr(words[i], '=');
        if (eq) { *eq = 0; set_key(d, words[i], eq + 1); }
        else set_key(d, words[i], "");
    }
    ndev++;
}

static void find_units_file(char *out, size_t n)
{
    const char *env = getenv("DD4_UNITS");
    if (env && *env) { snprintf(out, n, "%s", env); return; }
    Dl_info info;
    if (dladdr((void *)find_units_file, &info) && info.dli_fname) {
        char lib[PATH_MAX];
        snprintf(lib, sizeof lib, "%s", info.dli_fname);
        char *slash = strrchr(lib, '/');
        if (slash) {
            *slash = 0;
            snprintf(out, n, "%s/../stubs/units.txt", lib);
            if (access(out, R_OK) == 0) return;
        }
    }
    snprintf(out, n, "stubs/units.txt");
}

/* ---- disk contents ------------------------------------------------------------------------ */

/* A new backing file: a readable first sector ending in 55 AA, then bytes drawn from the seed. */
static void make_file(const char *path, uint64_t size, const char *seed, int blank)
{
    if (access(path, F_OK) == 0) return;
    FILE *f = fopen(path, "wb");
    if (!f) return;
    unsigned char buf[65536];
    uint32_t x = hash(seed) | 1;
    for (uint64_t done = 0; done < size;) {
        size_t chunk = size - done < sizeof buf ? (size_t)(size - done) : sizeof buf;
        for (size_t i = 0; i < chunk; i++) {
            x ^= x << 13; x ^= x >> 17; x ^= x << 5;
            buf[i] = blank ? 0 : (unsigned char)x;
        }
        if (done == 0 && !blank && chunk >= 512) {
            memset(buf, 0, 512);
            snprintf((char *)buf, 440, "Simulated disk contents (%s)\n", seed);
            buf[510] = 0x55; buf[511] = 0xAA;
        }
        fwrite(buf, 1, chunk, f);
        done += chunk;
    }
    fclose(f);
}

static uint64_t file_size(const char *path)
{
    struct stat st;
    return stat(path, &st) == 0 ? (uint64_t)st.st_size : 0;
}

/* Copies [from, to) of one file into another, in place. */
static int copy_range(const char *src, const char *dst, uint64_t from, uint64_t to)
{
    int in = open(src, O_RDONLY), out = open(dst, O_WRONLY | O_CREAT, 0666);
    int rc = 0;
    if (in < 0 || out < 0) rc = -1;
    unsigned char buf[65536];
    while (rc == 0 && from < to) {
        size_t chunk = to - from < sizeof buf ? (size_t)(to - from) : sizeof buf;
        ssize_t r = pread(in, buf, chunk, (off_t)from);
        if (r <= 0 || pwrite(out, buf, (size_t)r, (off_t)from) != r) rc = -1;
        else from += (uint64_t)r;
    }
    if (in >= 0) close(in);
    if (out >= 0) close(out);
    return rc;
}

static int is_unit(const Dev *d) { return d->kind != KIND_DISK; }

/* The file that stands for what the host sees on a device. */
static const char *contents(Dev *d) { return is_unit(d) ? d->ch[d->active].file : d->file; }

static uint64_t logical_blocks(const Dev *d)
{
    if (!is_unit(d)) return d->blocks;
    if (d->kind != KIND_RAID1) return d->ch[0].blocks;
    uint64_t m = 0;
    for (int c = 0; c < d->nch; c++)
        if (d->ch[c].state == CH_OK && (m == 0 || d->ch[c].blocks < m)) m = d->ch[c].blocks;
    return m;
}

/* ---- configuration ------------------------------------------------------------------------ */

static void default_config(const Dev *d, unsigned char *b)
{
    memset(b, 0, CFG_SIZE);
    b[0] = 0x5A; b[1] = 0xA5; b[510] = 0xA5; b[511] = 0x5A;
    put16(b, G + 0, 1);        /* RAID-1 */
    put16(b, G + 4, 10);       /* rebuild release time */
    put16(b, G + 8, 30);       /* rebuild time-out */
    put16(b, G + 12, d->host); /* HostConnection */
    put16(b, G + 14, 5);       /* reject level */
    put16(b, G + 18, 7);       /* UDMA AUTO */
    put16(b, G + 22, 1);       /* buzzer continuous */
    b[G + 25] = 12;            /* beep on and off: 3 seconds, in the form the Buzzer tab saves */
    b[G + 27] = 12;
    b[S + 0] = 2;              /* 38400 baud */
    b[S + 3] = 1; b[S + 4] = 1;
    put16(b, S + 10, 1);
    put16(b, S + 12, 100);     /* copy 100 % */
    put16(b, S + 14, 3);       /* host retries */
    b[S + 16] = 1; b[S + 18] = 1; b[S + 19] = 1; b[S + 20] = 1; b[S + 27] = 1;
    b[S + 32] = 1;             /* EzCopy target channel */
    b[CFG_DUPTYPE] = 0;        /* the program's first style: one source onto the other channels */
    for (int c = 0; c < MAXCH; c++) {
        int o = CFG_CHANNEL + 32 * c;
        put16(b, o + 0, 1); put16(b, o + 2, 30); put16(b, o + 4, 10); put16(b, o + 6, 5);
        put16(b, o + 20, 1);
    }
}

/* The fields the unit itself owns: the host can read them but not write them. */
static void set_identity(Dev *d)
{
    unsigned char *b = d->config;
    b[0] = 0x5A; b[1] = 0xA5; b[510] = 0xA5; b[511] = 0x5A;
    put16(b, 2, d->product);
    memset(b + CFG_TYPE, 0, 16);
    memcpy(b + CFG_TYPE, d->type, strlen(d->type));
    memset(b + CFG_SERIAL, 0, 16);
    memcpy(b + CFG_SERIAL, d->unit_serial, strlen(d->unit_serial));
    put16(b, CFG_BASEFW, d->fw);
    put16(b, CFG_BASEFPGA, d->fpga);
}

static void save_config(Dev *d)
{
    char file[PATH_MAX + 16];
    snprintf(file, sizeof file, "%s/config.bin", d->dir);
    FILE *f = fopen(file, "wb");
    if (f) { fwrite(d->config, 1, CFG_SIZE, f); fclose(f); }
}

static void load_config(Dev *d)
{
    char file[PATH_MAX + 16];
    snprintf(file, sizeof file, "%s/config.bin", d->dir);
    FILE *f = fopen(file, "rb");
    int ok = 0;
    if (f) {
        ok = fread(d->config, 1, CFG_SIZE, f) == CFG_SIZE && d->config[0] == 0x5A && d->config[1] == 0xA5;
        fclose(f);
    }
    if (!ok) default_config(d, d->config);
    set_identity(d);
    save_config(d);
}

/* ---- set-up ------------------------------------------------------------------------------- */

static void init_device(int i)
{
    Dev *d = &devs[i];
    static const char *kinds[] = { "disk", "raid1", "duplicator", "ezcopy" };
    if (!d->name[0]) snprintf(d->name, sizeof d->name, "%s%d", kinds[d->kind], i);
    snprintf(d->dir, sizeof d->dir, "%s/%d-%s", data_dir, i, d->name);
    mkdirs(d->dir);
    if (!d->serial[0]) snprintf(d->serial, sizeof d->serial, "SIM%08X", hash(d->dir));
    d->data_bytes = (d->data_bytes + 511) / 512 * 512;
    if (d->data_bytes == 0) d->data_bytes = 512;
    if (!is_unit(d)) {
        if (!d->blocks) d->blocks = d->data_bytes / 512;
        if (!d->model[0]) snprintf(d->model, sizeof d->model, "%s", d->name);
        snprintf(d->file, sizeof d->file, "%s/disk.img", d->dir);
        make_file(d->file, d->data_bytes, d->serial, 0);
        return;
    }
    if (d->kind == KIND_RAID1) {
        if (!d->subtype) d->subtype = 15;
        if (!d->type[0]) snprintf(d->type, sizeof d->type, "EzRaid-HSwap");
        if (d->nch < 2) d->nch = 2;
    } else if (d->kind == KIND_DUPLICATOR) {
        d->subtype = 0x14;
        if (!d->type[0]) snprintf(d->type, sizeof d->type, "Duplicator");
        if (d->nch < 3) d->nch = 3;
    } else {
        d->subtype = 0x0E;
        if (!d->type[0]) snprintf(d->type, sizeof d->type, "EzCopy");
        if (d->nch < 2) d->nch = 2;
    }
    d->product = d->subtype;
    if (!d->model[0]) snprintf(d->model, sizeof d->model, "%s", d->type);
    for (int c = 0; c < d->nch; c++) {
        Channel *ch = &d->ch[c];
        if (!ch->blocks) ch->blocks = d->blocks ? d->blocks : d->data_bytes / 512;
        if (!ch->model[0] && ch->state != CH_MISSING) snprintf(ch->model, sizeof ch->model, "SIM DISK %d", c);
        if (!ch->serial[0] && ch->state != CH_MISSING) snprintf(ch->serial, sizeof ch->serial, "SIMCH%d%06X", c, hash(d->dir) & 0xFFFFFF);
        snprintf(ch->file, sizeof ch->file, "%s/channel%d.img", d->dir, c);
        /* RAID-1 channels start as mirrors of one another; a duplicator's targets start blank. */
        if (ch->state != CH_MISSING)
            make_file(ch->file, d->data_bytes, d->kind == KIND_RAID1 ? d->unit_serial : ch->serial,
                      d->kind != KIND_RAID1 && c > 0);
    }
    if (!d->blocks) d->blocks = logical_blocks(d);
    for (int c = d->nch - 1; c >= 0; c--) if (d->ch[c].state == CH_OK && (c == 0 || d->kind == KIND_RAID1)) d->active = c;
    d->identical = 1;
    load_config(d);
}

static void read_units(void)
{
    ndev = 0;
    const char *env = getenv("DD4_DATA");
    snprintf(data_dir, sizeof data_dir, "%s", env && *env ? env : "/tmp/dd4sim");
    mkdirs(data_dir);
    char path[PATH_MAX];
    find_units_file(path, sizeof path);
    FILE *f = fopen(path, "r");
    if (!f) return;
    char line[4096];
    while (fgets(line, sizeof line, f)) parse_line(line);
    fclose(f);
    for (int i = 0; i < ndev; i++) init_device(i);
}

static void load_units(void)
{
    static pthread_once_t once = PTHREAD_ONCE_INIT;
    pthread_once(&once, read_units);
}

static Dev *dev_at(int i)
{
    load_units();
    return i >= 0 && i < ndev ? &devs[i] : NULL;
}

/* ---- logs --------------------------------------------------------------------------------- */

static void channel_log(Channel *ch, int event, int reg, uint64_t lba, unsigned blocks)
{
    if (ch->nlog == LOGMAX) { memmove(ch->log, ch->log + 1, sizeof ch->log[0] * (LOGMAX - 1)); ch->nlog--; }
    unsigned char *r = ch->log[ch->nlog++].rec;
    memset(r, 0, 16);
    put32(r, 0, (uint32_t)time(NULL));
    r[4] = (unsigned char)event; r[5] = (unsigned char)reg;
    put64(r, 6, lba);
    r[14] = blocks & 0xFF; r[15] = (blocks >> 8) & 0xFF;
}

/* The rebuild error log: valid, request, source, targets, count at 5..6, 16-byte records from 10
 * (channel: the source for a read error, a target for a write error; error type, error register,
 * LBA, blocks). */
static void write_error_log(Dev *d)
{
    unsigned char *b = d->errlog;
    memset(b, 0, sizeof d->errlog);
    b[0] = 1; b[1] = (unsigned char)d->rb_cmd; b[2] = (unsigned char)d->rb_src; b[3] = (unsigned char)d->rb_targets;
    int n = d->errors_cfg > 255 ? 255 : d->errors_cfg;
    put16(b, 5, (unsigned)n);
    uint64_t total = d->rb_total / 512;
    for (int k = 0; k < n; k++) {
        unsigned char *r = b + 10 + 16 * k;
        uint64_t lba = total * (uint64_t)(k + 1) / (uint64_t)(n + 1);
        int c = k % 2 ? -1 : d->rb_src; /* reading the source, writing a target */
        for (int t = 0; c < 0 && t < d->nch; t++) if (d->rb_targets & (1u << t)) c = t;
        r[0] = (unsigned char)c;
        r[1] = k % 2 ? 1 : 9;    /* Time_Out_Error, Bad_Status */
        r[2] = 0x40;             /* uncorrectable data */
        put64(r, 3, lba);
        r[11] = 8;
        channel_log(&d->ch[c], r[1], r[2], lba, 8);
    }
    d->errlog_valid = 1;
}

/* ---- rebuild and duplication -------------------------------------------------------------- */

static void finish_run(Dev *d, int sub)
{
    d->rb_state = RBS_STANDBY;
    d->rb_sub = sub;
    d->buzzer = sub != RBSUB_COMPLETED;
    if (sub == RBSUB_ABORTED) { d->identical = 0; return; }
    for (int c = 0; c < d->nch; c++)
        if (d->rb_targets & (1u << c)) d->ch[c].state = CH_OK;
    d->identical = 1;
    write_error_log(d);
    put16(d->config, CFG_INFO + 4, get16(d->config, CFG_INFO + 4) + 1); /* rebuilds run */
    put32(d->config, CFG_INFO + 8, (uint32_t)time(NULL));
    save_config(d);
}

/* Brings a running rebuild or duplication up to the wall clock: the share of the time passed is
 * the share of the source copied to each target. */
static void advance(Dev *d)
{
    if (d->rb_state != RBS_RUNNING) return;
    double secs = d->rb_secs > 0 ? d->rb_secs : 1;
    double f = (now() - d->rb_start) / secs;
    if (f > 1) f = 1;
    uint64_t upto = (uint64_t)(d->rb_total * f);
    for (int c = 0; c < d->nch; c++)
        if (d->rb_targets & (1u << c))
            copy_range(d->ch[d->rb_src].file, d->ch[c].file, d->rb_done, upto);
    d->rb_done = upto;
    d->rb_pct = (int)(f * 100);
    if (f >= 1) finish_run(d, d->errors_cfg > 0 ? RBSUB_BAD_SECTORS : RBSUB_COMPLETED);
}

static int start_run(Dev *d, int cmd)
{
    if (d->rb_state == RBS_RUNNING) return 0;
    int src = d->kind == KIND_RAID1 ? d->active : 0;
    unsigned targets = 0;
    if (d->kind == KIND_RAID1) {
        targets = 1u << (src == 0 ? 1 : 0);
    } else {
        int want = d->kind == KIND_DUPLICATOR ? d->nch - 1 : 1;
        for (int c = 1; c < d->nch && want > 0; c++)
            if (d->ch[c].state != CH_MISSING) { targets |= 1u << c; want--; }
    }
    if (d->ch[src].state != CH_OK) return ERR_UTIL_CMD_FAILED;
    if (!targets) return ERR_UTIL_MIRROR_HARDWARE_NOT_PRESENT;
    for (int c = 0; c < d->nch; c++) {
        if (!(targets & (1u << c))) continue;
        if (d->ch[c].state == CH_MISSING) return ERR_UTIL_MIRROR_HARDWARE_NOT_PRESENT;
        if (d->ch[c].blocks < d->ch[src].blocks) return ERR_UTIL_TARGET_DEVICE_CAP_TOOSMALL;
    }
    uint64_t size = file_size(d->ch[src].file);
    if (d->kind != KIND_RAID1) size = size * (get16(d->config, S + 12) % 101) / 100;
    d->rb_cmd = cmd; d->rb_src = src; d->rb_targets = targets;
    d->rb_total = size; d->rb_done = 0; d->rb_pct = 0;
    d->rb_parts = d->partitions > 0 ? d->partitions : 1;
    d->rb_start = now();
    const char *e = getenv("DD4_REBUILD_SECONDS"); /* a run's length for all units (tests) */
    d->rb_secs = e && *e ? atof(e) : d->rebuild_seconds;
    d->rb_state = RBS_RUNNING;
    d->rb_sub = 0;
    d->identical = 0;
    for (int c = 0; c < d->nch; c++)
        if (targets & (1u << c)) channel_log(&d->ch[c], 8, 0, 0, 0); /* Drive_Has_Been_Found */
    return 0;
}

static void fill_utility(Dev *d, unsigned char *b, int cmd, int sub)
{
    memset(b, 0, CFG_SIZE);
    memcpy(b, "BRIRELIA", 8);
    b[U_COMMAND] = (unsigned char)cmd; b[U_SUBCOMMAND] = (unsigned char)sub;
    b[13] = 0xAA; b[14] = 0x55; b[15] = 0xA5;
    b[U_STATUS] = (unsigned char)d->rb_state; b[U_SUBSTATUS] = (unsigned char)d->rb_sub;
    b[U_LASTCMD] = (unsigned char)cmd; b[U_LASTSUB] = (unsigned char)sub;
    b[U_SOURCE] = (unsigned char)d->rb_src; b[U_TARGETS] = (unsigned char)d->rb_targets;
    put32(b, U_START, (uint32_t)d->rb_start);
    b[U_PERCENT] = (unsigned char)d->rb_pct;
    put64(b, U_LBA, d->rb_done / 512);
    put64(b, U_TOTAL, d->rb_total / 512);
    b[U_PARTS] = (unsigned char)d->rb_parts;
    int part = d->rb_parts * d->rb_pct / 100;
    b[U_PART] = (unsigned char)(part >= d->rb_parts && d->rb_parts ? d->rb_parts - 1 : part);
    b[U_RBSTATUS] = (unsigned char)d->rb_sub;
    put16(b, U_DATASIZE, 293);
    b[U_MARKER] = 0x5A;
    b[U_HOSTCMD] = (unsigned char)cmd; b[U_HOSTCMD + 1] = (unsigned char)sub;
    put64(b, U_STEP, d->rb_done / 512);
    put64(b, U_STEPS, d->rb_total / 512);
}

static void put_swapped(unsigned char *b, int off, const char *s, int len)
{
    for (int i = 0; i < len; i++) {
        int j = i ^ 1;
        b[off + j] = (unsigned char)(i < (int)strlen(s) ? s[i] : ' ');
    }
}

static void fill_array(Dev *d, unsigned char *b)
{
    advance(d);
    memset(b, 0, CFG_SIZE);
    b[0] = 0x5A; b[1] = 0xA5;
    int degraded = 0;
    for (int c = 0; c < d->nch; c++) if (d->ch[c].state != CH_OK) degraded = 1;
    int running = d->rb_state == RBS_RUNNING;
    unsigned char *a = b + ARR_ATTR;
    a[0] = 1;
    a[1] = (unsigned char)d->subtype;
    a[2] = (unsigned char)d->nch;
    a[3] = (unsigned char)d->active;
    a[4] = 0; a[5] = 1; a[6] = 0xFF; a[7] = 0xFF;
    a[8] = degraded ? 1 : (running || !d->identical) ? 2 : 3;
    a[10] = !degraded && !running && d->identical;
    a[11] = !degraded;
    a[12] = d->config[S + 19]; a[13] = d->config[S + 20];
    a[14] = (unsigned char)d->rb_state; a[15] = (unsigned char)d->rb_sub;
    a[16] = (unsigned char)d->rb_src;
    for (int c = 0; c < d->nch; c++) if (d->rb_targets & (1u << c)) { a[17] = (unsigned char)c; break; }
    put64(b, ARR_LOGICAL, logical_blocks(d));
    b[ARR_STATUSLED] = running ? 2 : degraded ? 32 : 1;
    for (int c = 0; c < d->nch; c++) {
        Channel *ch = &d->ch[c];
        unsigned char *p = b + ARR_CHANNEL + ARR_CHSIZE * c;
        int target = running && (d->rb_targets & (1u << c));
        if (ch->state == CH_MISSING) { p[3] = 2; continue; }
        p[0] = ch->state == CH_OK;
        p[1] = ch->state == CH_FAILED ? 9 : c == d->active ? 1 : 2;
        p[2] = ch->state == CH_OK;
        p[3] = ch->state == CH_FAILED ? 6 : target ? 5 : 1;
        put64(p, 8, ch->blocks);
        put_swapped(p, 16, ch->model, 40);
        put_swapped(p, 56, ch->serial, 20);
    }
}

/* ---- discovery ---------------------------------------------------------------------------- */

EXPORT int SetStorageDevicesData(void)
{
    pthread_mutex_lock(&lock);
    load_units();
    int n = ndev;
    pthread_mutex_unlock(&lock);
    return n;
}

EXPORT int GetStorageDevicesInfoLength(int device)
{
    return dev_at(device) ? DEVINFO_LEN : 0;
}

EXPORT int GetDeviceMemberOffset(int member)
{
    return member >= 0 && member < 21 ? dev_member[member] + 4 : -1;
}

EXPORT int GetDeviceInformation(int device, unsigned char *b)
{
    pthread_mutex_lock(&lock);
    Dev *d = dev_at(device);
    if (!d) { pthread_mutex_unlock(&lock); return -1; }
    memset(b, 0, DEVINFO_LEN);
    b[dev_member[0]] = 0;
    b[2] = (unsigned char)device;
    b[3] = (unsigned char)(d->bus ? d->bus : 3);
    b[dev_member[2]] = d->removable ? 11 : 12;
    b[dev_member[3]] = (unsigned char)d->boot;
    b[dev_member[4]] = (unsigned char)d->removable;
    b[dev_member[5]] = (unsigned char)d->swap;
    b[dev_member[6]] = (unsigned char)d->partitions;
    put64(b, dev_member[7], 0x1000u + (unsigned)device);
    put32(b, dev_member[8], hash(d->serial));
    memcpy(b + dev_member[9], d->model, strlen(d->model));
    memcpy(b + dev_member[10], d->vendor, strlen(d->vendor));
    memcpy(b + dev_member[11], d->serial, strlen(d->serial));
    memcpy(b + dev_member[12], d->rev, strlen(d->rev));
    put64(b, dev_member[13], logical_blocks(d));
    b[dev_member[14]] = (unsigned char)d->boot;
    uint64_t part = logical_blocks(d) / (uint64_t)(d->partitions > 0 ? d->partitions : 1);
    for (int p = 0; p < 4 && p < d->partitions; p++) {
        unsigned char *e = b + dev_member[15 + p];
        e[0] = p == 0 && d->boot ? 0x80 : 0;
        e[4] = 0x07;
        put32(e, 8, (uint32_t)(2048 + part * (uint64_t)p));
        put32(e, 12, (uint32_t)(part - 2048));
    }
    b[dev_member[19]] = (unsigned char)d->system;
    b[dev_member[20]] = (unsigned char)is_unit(d);
    b[dev_member[20] + 1] = (unsigned char)d->protocol;
    pthread_mutex_unlock(&lock);
    return 0;
}

EXPORT int64_t Get_DeviceCapacity(unsigned char device)
{
    pthread_mutex_lock(&lock);
    Dev *d = dev_at(device);
    int64_t v = d ? (int64_t)logical_blocks(d) : 0;
    pthread_mutex_unlock(&lock);
    return v;
}

EXPORT int GetDeviceGuid(unsigned char device, unsigned char *b)
{
    Dev *d = dev_at(device);
    if (!d) { b[0] = 0; return -1; }
    uint32_t h1 = hash(d->serial), h2 = hash(d->dir);
    sprintf((char *)b, "{%08X-%04X-%04X-%04X-%04X%08X}", h1, device & 0xFFFF, (h2 >> 16) & 0xFFFF,
            h2 & 0xFFFF, (h1 >> 16) & 0xFFFF, h2 ^ h1);
    return 0;
}

EXPORT int GetDiskDriveLetters(int device, unsigned char *drives)
{
    Dev *d = dev_at(device);
    memset(drives, 0, 27);
    if (!d) return 0;
    int n = 0;
    for (const char *p = d->letters; *p && n < 26; p++)
        if (isalpha((unsigned char)*p)) drives[n++] = (unsigned char)toupper((unsigned char)*p);
    return n;
}

/* ---- offsets ------------------------------------------------------------------------------ */

EXPORT int GetDupliDiskConfigurationMemberOffset(unsigned char member)
{
    return member < 27 ? cfg_member[member] : -1;
}

EXPORT int GetChannelConfigurationMemberOffset(unsigned char member, unsigned char channel)
{
    return member < 12 && channel < MAXCH ? CFG_CHANNEL + 32 * channel + 2 * member : -1;
}

EXPORT int GetDupliDiskRaidArrayMemberOffset(unsigned char member, unsigned char channel)
{
    int ch = ARR_CHANNEL + ARR_CHSIZE * channel;
    if (channel >= MAXCH) return -1;
    switch (member) {
    case 0: return ARR_ATTR;      /* ArrayType */
    case 1: return ch;            /* ChannelServiceMode */
    case 2: return ch + 16;       /* ChannelModelNumber */
    case 3: return ch + 56;       /* ChannelSerialNumber */
    case 4: return ch + 3;        /* LedStatus */
    case 5: return ARR_STATUSLED; /* StatusLEDState */
    case 6: return ch + 8;        /* DiskCapacity */
    case 7: return ARR_LOGICAL;   /* LogicalDiskCapacity */
    }
    return -1;
}

EXPORT int GetUtiltyBufferMemberOffset(unsigned char member)
{
    if (member < 25) return util_member[member];
    if (member >= 32 && member < 42) return util_serial_member[member - 32];
    return -1;
}

EXPORT int CopyBuffer(unsigned char *dst, const unsigned char *src, int length)
{
    if (length > 0) memmove(dst, src, (size_t)length);
    return 0;
}

/* ---- commands ----------------------------------------------------------------------------- */

typedef void (*dd4_progress)(int progress, unsigned char phase);

static void restore_defaults(Dev *d, int sub)
{
    unsigned char def[CFG_SIZE];
    default_config(d, def);
    static const int ranges[7][12] = {
        { 0 },
        { G, CFG_DUPTYPE + 1, CFG_CHANNEL, CFG_CHANNEL + 96 },
        { S, S + 3, S + 18, S + 19, S + 23, S + 24 },
        { G + 22, G + 28, S + 10, S + 12, S + 3, S + 5 },
        { S + 12, S + 14, S + 31, S + 32, G + 14, G + 16, G + 4, G + 6, CFG_DUPTYPE, CFG_DUPTYPE + 1 },
        { S + 16, S + 18, G + 18, G + 20, S + 14, S + 16 },
        { S + 18, S + 19, S + 27, S + 28 } };
    for (int i = 0; i < 12 && ranges[sub][i + 1]; i += 2)
        memcpy(d->config + ranges[sub][i], def + ranges[sub][i], (size_t)(ranges[sub][i + 1] - ranges[sub][i]));
    if (sub == 6) {
        for (int c = 0; c < d->nch; c++) d->ch[c].nlog = 0;
        d->errlog_valid = 0;
    }
    save_config(d);
}

static int unit_command(Dev *d, int cmd, int sub, dd4_progress cb, unsigned char *b)
{
    switch (cmd) {
    case 2: /* leave the upgrade and run the base firmware */
        if (sub != 1) return ERR_UTIL_SUBCMD_NOT_SUPPORTED;
        if (!get16(d->config, CFG_UPFW)) return ERR_UTIL_HOST_NO_FW;
        for (int p = 0; p <= 100 && cb; p += 25) cb(p, 0);
        put16(d->config, CFG_UPFW, 0);
        put16(d->config, CFG_UPFPGA, 0);
        save_config(d);
        if (cb) cb(100, 2);
        return 0;
    case 4:
        switch (sub) {
        case 0: memcpy(b, d->config, CFG_SIZE); return 0;
        case 2: fill_array(d, b); return 0;
        case 4:
            advance(d);
            if (!d->errlog_valid) return ERR_UTIL_PLOG_EMPTY;
            memcpy(b, d->errlog, sizeof d->errlog);
            return 0;
        case 7: {
            int c = b[0];
            if (c >= d->nch) return ERR_UTIL_SUBCMD_INVALID;
            Channel *ch = &d->ch[c];
            memset(b, 0, 4097);
            b[0] = 1; b[1] = (unsigned char)c;
            put16(b, 2, (unsigned)ch->nlog);
            for (int i = 0; i < ch->nlog; i++) memcpy(b + 4 + 16 * i, ch->log[i].rec, 16);
            return 0;
        }
        }
        return ERR_UTIL_SUBCMD_NOT_SUPPORTED;
    case 5:
        if (sub != 0) return ERR_UTIL_SUBCMD_NOT_SUPPORTED;
        if (b[0] != 0x5A || b[1] != 0xA5 || b[510] != 0xA5 || b[511] != 0x5A) return ERR_UTIL_INVALID_SIG_BYTES;
        memcpy(d->config + G, b + G, 510 - G);
        save_config(d);
        return 0;
    case 8: /* silence the buzzer */
        d->buzzer = 0;
        return 0;
    case 10:
        if (sub < 1 || sub > 6) return ERR_UTIL_SUBCMD_INVALID;
        restore_defaults(d, sub);
        return 0;
    case 11: {
        int rc = 0;
        advance(d);
        if (sub == RB_EXECUTE) {
            if (d->kind != KIND_RAID1) return ERR_UTIL_CMD_NOT_SUPPORTED;
            rc = start_run(d, 11);
        } else if (sub == RB_CANCEL) {
            if (d->rb_state == RBS_RUNNING) finish_run(d, RBSUB_ABORTED);
        } else if (sub != RB_CONFIRM && sub != RB_STATUS) {
            return ERR_UTIL_SUBCMD_NOT_SUPPORTED;
        }
        if (rc) return rc;
        fill_utility(d, b, cmd, sub);
        return 0;
    }
    case 20: { /* scan a channel for its drive */
        if (sub >= d->nch) return ERR_UTIL_SUBCMD_INVALID;
        Channel *ch = &d->ch[sub];
        if (ch->state == CH_MISSING) return ERR_UTIL_INVALID_DRIVE_PATH;
        channel_log(ch, 8, 0, 0, 0);
        return 0;
    }
    case 21: {
        if (sub != 0) return ERR_UTIL_SUBCMD_NOT_SUPPORTED;
        if (d->kind == KIND_RAID1) return ERR_UTIL_CMD_NOT_SUPPORTED;
        int rc = start_run(d, 21);
        if (!rc) fill_utility(d, b, cmd, sub);
        return rc;
    }
    case CMD_CLEAR_LOGS:
        if (sub >= d->nch) return ERR_UTIL_SUBCMD_INVALID;
        d->ch[sub].nlog = 0;
        return 0;
    }
    return ERR_UTIL_CMD_NOT_SUPPORTED;
}

EXPORT int SendNew_DD4Command(char volume, unsigned char device, unsigned char cmd, unsigned char sub,
                              dd4_progress cb, unsigned char *buffer)
{
    (void)volume;
    /* $DD4_REFUSE "cmd,sub": the unit answers that command with a failure and fills nothing (tests). */
    char refused[16];
    snprintf(refused, sizeof refused, "%d,%d", cmd, sub);
    const char *e = getenv("DD4_REFUSE");
    pthread_mutex_lock(&lock);
    Dev *d = dev_at(device);
    int rc = e && !strcmp(e, refused) ? ERR_UTIL_CMD_FAILED
           : d && is_unit(d) ? unit_command(d, cmd, sub, cb, buffer) : ERR_UTIL_COMM_FAILUE;
    pthread_mutex_unlock(&lock);
    lib_log(rc != 0, "Device %d command (%d,%d) status %d", device, cmd, sub, rc);
    return rc;
}

/* A serial command block: "ARCO", protocol 17, command, sub command, the payload length after
 * the 16-byte header (bytes 7..8), the reply length (bytes 9..10), a header checksum at 11, then
 * the 256-byte utility block and room for 512 data bytes. Returns the bytes to send. */
EXPORT int GenerateDD4CommandBlock(unsigned char cmd, unsigned char sub, unsigned char *b)
{
    int data_out = cmd == 5 || (cmd == 12 && sub == 2);
    int data_in = cmd == 4 || (cmd == 11 && sub == RB_STATUS);
    int payload = 256 + (data_out ? 512 : 0);
    memset(b, 0, 16 + 256);
    memcpy(b, "ARCO", 4);
    b[4] = 17; b[5] = cmd; b[6] = sub;
    put16(b, 7, (unsigned)payload);
    put16(b, 9, data_in ? 768 : 256);
    unsigned sum = 0;
    for (int i = 0; i < 11; i++) sum += b[i];
    b[11] = (unsigned char)(0x100 - (sum & 0xFF));
    unsigned char *u = b + 16;
    memcpy(u, "ARCO", 4);
    u[U_COMMAND] = cmd; u[U_SUBCOMMAND] = sub;
    u[13] = 0xAA; u[14] = 0x55; u[15] = 0xA5;
    put16(u, U_DATASIZE, 293);
    u[U_MARKER] = 0x5A;
    u[U_HOSTCMD] = cmd; u[U_HOSTCMD + 1] = sub;
    return 16 + payload;
}

/* ---- firmware ----------------------------------------------------------------------------- */

static int hexval(int c)
{
    if (c >= '0' && c <= '9') return c - '0';
    c = toupper(c);
    return c >= 'A' && c <= 'F' ? c - 'A' + 10 : -1;
}

typedef struct { uint32_t addr; int len; unsigned char data[255]; } HexRec;

/* Reads an Intel HEX file: every line must be a record with a good checksum, and the file must
 * hold data and end with an end-of-file record. Returns the data records, or NULL. */
static HexRec *read_hex(const char *path, int *count, int *err)
{
    FILE *f = fopen(path, "r");
    if (!f) { *err = ERR_UTIL_INVALID_DRIVE_PATH; return NULL; }
    HexRec *recs = NULL;
    int n = 0, cap = 0, eof = 0, bad = 0;
    uint32_t base = 0;
    char line[1024];
    while (!bad && !eof && fgets(line, sizeof line, f)) {
        size_t l = strlen(line);
        while (l && (line[l - 1] == '\n' || line[l - 1] == '\r' || line[l - 1] == ' ')) line[--l] = 0;
        if (!l) continue;
        if (line[0] != ':' || l < 11 || (l - 1) % 2) { bad = 1; break; }
        unsigned char raw[260];
        int nb = (int)(l - 1) / 2;
        for (int i = 0; i < nb && !bad; i++) {
            int hi = hexval(line[1 + 2 * i]), lo = hexval(line[2 + 2 * i]);
            if (hi < 0 || lo < 0) bad = 1;
            raw[i] = (unsigned char)(hi * 16 + lo);
        }
        if (bad || nb != raw[0] + 5) { bad = 1; break; }
        unsigned sum = 0;
        for (int i = 0; i < nb; i++) sum += raw[i];
        if (sum & 0xFF) { bad = 1; break; }
        int type = raw[3];
        uint32_t off = (uint32_t)(raw[1] << 8 | raw[2]);
        if (type == 0) {
            if (n == cap) { cap = cap ? cap * 2 : 256; recs = realloc(recs, sizeof *recs * (size_t)cap); }
            recs[n].addr = base + off;
            recs[n].len = raw[0];
            memcpy(recs[n].data, raw + 4, raw[0]);
            n++;
        } else if (type == 1) eof = 1;
        else if (type == 2 && raw[0] == 2) base = (uint32_t)(raw[4] << 8 | raw[5]) << 4;
        else if (type == 4 && raw[0] == 2) base = (uint32_t)(raw[4] << 8 | raw[5]) << 16;
        else if (type != 3 && type != 5) bad = 1;
    }
    fclose(f);
    for (int i = 0; i < n && !bad; i++) if (recs[i].addr + (uint32_t)recs[i].len > 16u * 1024 * 1024) bad = 1;
    if (bad || !eof || n == 0) { free(recs); *err = ERR_UTIL_INVALID_FW_IMAGE_SIZE; return NULL; }
    *count = n;
    return recs;
}

/* The revision the file carries: the last group of four hex digits in its name (HSwap_1305_U.hex
 * gives 1305), else one past the revision the unit runs now. */
static unsigned file_revision(const char *path, unsigned current)
{
    const char *name = strrchr(path, '/');
    name = name ? name + 1 : path;
    unsigned rev = 0;
    for (const char *p = name; *p; p++) {
        int i = 0;
        while (i < 5 && isxdigit((unsigned char)p[i])) i++;
        if (i == 4 && (p == name || !isxdigit((unsigned char)p[-1]))) {
            unsigned v = (unsigned)strtoul((char[5]){ p[0], p[1], p[2], p[3], 0 }, NULL, 16);
            if (v >= 0x1000) rev = v;
        }
    }
    if (!rev) rev = current < 0xFFFF ? current + 1 : current;
    return rev;
}

EXPORT int FirmWareUpgrade(char volume, unsigned char device, dd4_progress cb, unsigned char *buffer)
{
    (void)volume;
    char raw[1025], path[PATH_MAX];
    snprintf(raw, sizeof raw, "%s", (char *)buffer);
    native_path(raw, path, sizeof path);
    pthread_mutex_lock(&lock);
    Dev *d = dev_at(device);
    char flash[PATH_MAX + 16];
    if (d) snprintf(flash, sizeof flash, "%s/flash.bin", d->dir);
    pthread_mutex_unlock(&lock);
    if (!d || !is_unit(d)) return ERR_UTIL_COMM_FAILUE;
    int n = 0, err = 0;
    HexRec *recs = read_hex(path, &n, &err);
    if (!recs) { lib_log(1, "Firmware upgrade of device %d from %s: error %d", device, path, err); return err; }
    cancel_request = 0;
    for (int p = 0; p <= 100; p += 10) { /* erase */
        if (cancel_request) { free(recs); return ERR_UTIL_CMD_ABORTED; }
        if (cb) cb(p, 0);
        usleep(100000);
    }
    int fd = open(flash, O_WRONLY | O_CREAT | O_TRUNC, 0666);
    if (fd < 0) { free(recs); return ERR_UTIL_CMD_FAILED; }
    if (cb) cb(n, 4);
    int last = -1;
    for (int i = 0; i < n; i++) {
        if (cancel_request) { close(fd); free(recs); return ERR_UTIL_CMD_ABORTED; }
        if (pwrite(fd, recs[i].data, (size_t)recs[i].len, recs[i].addr) != recs[i].len) {
            close(fd); free(recs); return ERR_UTIL_CMD_FAILED;
        }
        int pct = (i + 1) * 100 / n;
        if (pct != last) { if (cb) cb(pct, 1); last = pct; usleep(20000); }
    }
    close(fd);
    free(recs);
    pthread_mutex_lock(&lock);
    unsigned cur = get16(d->config, CFG_UPFW) ? get16(d->config, CFG_UPFW) : get16(d->config, CFG_BASEFW);
    put16(d->config, CFG_UPFW, file_revision(path, cur));
    save_config(d);
    pthread_mutex_unlock(&lock);
    if (cb) cb(100, 2);
    lib_log(0, "Firmware upgrade of device %d from %s: %d records", device, path, n);
    return 0;
}

/* ---- disk copy and image backup ----------------------------------------------------------- */

typedef void (*dup_progress)(unsigned char percent, unsigned char partition, unsigned char total);
typedef void (*img_progress)(unsigned char phase, unsigned char percent, int block, int blocks, unsigned char partition);

static double pace_seconds(void)
{
    const char *e = getenv("DD4_COPY_SECONDS");
    return e && *e ? atof(e) : 4.0;
}

EXPORT int DuplicateDiskData(dup_progress cb, unsigned char source, unsigned char target,
                             unsigned char type, unsigned char percent)
{
    (void)type;
    Dev *s = dev_at(source), *t = dev_at(target);
    if (!s) return ST_BAD_SOURCE;
    if (!t) return ST_BAD_BACKUP;
    if (source == target) return ST_SAME_HANDLE;
    if (logical_blocks(t) < logical_blocks(s)) return ST_TARGET_SMALL;
    cancel_request = 0;
    unsigned char parts = (unsigned char)(s->partitions > 0 ? s->partitions : 1);
    if (cb) cb(0, 0, 0); /* sizing */
    uint64_t size = file_size(contents(s));
    uint64_t tsize = file_size(contents(t));
    if (size > tsize) size = tsize;
    size = size * (percent > 100 ? 100 : percent) / 100;
    /* A mirrored unit writes every good channel. */
    const char *outs[MAXCH + 1];
    int nout = 0;
    if (t->kind == KIND_RAID1) {
        for (int c = 0; c < t->nch; c++) if (t->ch[c].state == CH_OK) outs[nout++] = t->ch[c].file;
    } else outs[nout++] = contents(t);
    double secs = pace_seconds(), start = now();
    uint64_t done = 0, step = size / 50 + 512;
    while (done < size) {
        if (cancel_request) return ST_ABORTED;
        uint64_t to = done + step > size ? size : done + step;
        for (int o = 0; o < nout; o++) copy_range(contents(s), outs[o], done, to);
        done = to;
        int pct = size ? (int)(done * 100 / size) : 100;
        if (cb) cb((unsigned char)pct, (unsigned char)(1 + (parts * pct / 101)), parts);
        double wait = start + secs * pct / 100 - now();
        if (wait > 0) usleep((useconds_t)(wait * 1e6));
    }
    if (t->kind == KIND_RAID1) t->identical = 1;
    lib_log(0, "Disk copy %d -> %d: %llu bytes", source, target, (unsigned long long)size);
    return ST_DUPLICATION_DONE;
}

/* Writes an image of the source's contents: a 512-byte header ("DD4IMAGE", the source's serial
 * and model, the size) and then the contents. A target folder gets a file named after the
 * source's serial. */
EXPORT int Backup_Disk_To_File(unsigned char source, unsigned char *volumes, img_progress cb,
                               const char *file, unsigned char application, unsigned char compression)
{
    (void)volumes; (void)application; (void)compression;
    Dev *s = dev_at(source);
    if (!s) return IMG_BAD_SOURCE;
    char path[PATH_MAX], target[PATH_MAX + 64];
    native_path(file, path, sizeof path);
    size_t l = strlen(path);
    struct stat st;
    if ((l && path[l - 1] == '/') || (stat(path, &st) == 0 && S_ISDIR(st.st_mode))) {
        mkdirs(path);
        snprintf(target, sizeof target, "%s%sImage_%s.img", path, l && path[l - 1] == '/' ? "" : "/", s->serial);
    } else snprintf(target, sizeof target, "%s", path);
    cancel_request = 0;
    uint64_t size = file_size(contents(s));
    int blocks = (int)(size / 512);
    if (cb) cb(3, 0, 0, blocks, 1);
    int in = open(contents(s), O_RDONLY);
    if (in < 0) return IMG_ERR_OPEN;
    FILE *out = fopen(target, "wb");
    if (!out) { close(in); return IMG_ERR_CREATE; }
    unsigned char head[512] = { 0 };
    memcpy(head, "DD4IMAGE", 8);
    snprintf((char *)head + 8, 24, "%s", s->serial);
    snprintf((char *)head + 32, 48, "%s", s->model);
    put64(head, 80, size);
    fwrite(head, 1, sizeof head, out);
    unsigned char buf[65536];
    double secs = pace_seconds(), start = now();
    uint64_t done = 0;
    int rc = IMG_OK;
    while (done < size) {
        if (cancel_request) { rc = IMG_ABORTED; break; }
        ssize_t r = pread(in, buf, sizeof buf, (off_t)done);
        if (r <= 0 || fwrite(buf, 1, (size_t)r, out) != (size_t)r) { rc = IMG_ERR_CREATE; break; }
        done += (uint64_t)r;
        int pct = (int)(done * 100 / size);
        if (cb) cb(0, (unsigned char)pct, (int)(done / 512), blocks, 1);
        double wait = start + secs * pct / 100 - now();
        if (wait > 0) usleep((useconds_t)(wait * 1e6));
    }
    close(in);
    fclose(out);
    if (rc != IMG_OK) unlink(target);
    lib_log(rc != IMG_OK, "Image backup of device %d to %s: status %d", source, target, rc);
    return rc;
}

EXPORT int CancelBackup_Restore(void)
{
    cancel_request = 1;
    return 0;
}

EXPORT int CloseAllHandles(void) { return 0; }
EXPORT int CloseDeviceHandle(unsigned char device) { (void)device; return 0; }

/* ---- swap-device properties --------------------------------------------------------------- */

static void prop(int m, const char *v) { snprintf((char *)props + PROP_FIELD(m), 32, "%s", v); }

/* Fills the property block of the swap device that holds the given drive letter (or, when no disk
 * holds it, the first swap device). */
EXPORT int GetDD4PropertiesBuffer(unsigned char *b, char drive)
{
    pthread_mutex_lock(&lock);
    load_units();
    Dev *d = NULL;
    for (int i = 0; i < ndev && !d; i++)
        if (devs[i].swap && drive && strchr(devs[i].letters, toupper((unsigned char)drive))) d = &devs[i];
    for (int i = 0; i < ndev && !d; i++) if (devs[i].swap) d = &devs[i];
    memset(props, 0, sizeof props);
    props_valid = d != NULL;
    if (d) {
        char v[32];
        memcpy(props, "DD4PROP", 7);
        prop(0, "ZBackup");
        prop(1, d->bus == 7 ? "USB" : "ATA");
        prop(2, "Good");
        prop(3, "Mounted");
        prop(4, "Disabled");
        prop(5, "Not Protected");
        prop(6, "Off");
        prop(7, "Unlocked");
        prop(8, "Base");
        prop(9, "Green");
        snprintf(v, sizeof v, "%04X", d->fpga); prop(10, v);
        snprintf(v, sizeof v, "%04X", d->fw); prop(11, v);
        prop(12, "Normal");
        prop(13, "Mounted");
        prop(14, d->serial);
        prop(15, "Swap");
        prop(16, "UDMA-5");
        prop(17, "SIM");
        prop(18, "0");
        prop(19, "Master");
        prop(20, "All");
        prop(21, "0");
        prop(22, d->model);
        prop(23, d->serial);
    }
    memcpy(b, props, sizeof props);
    pthread_mutex_unlock(&lock);
    return d ? 0 : 29; /* EzImageStatus.Err_InvalidZBackupDevice */
}

EXPORT int GetSwapDeviceMemberOffset(unsigned char member, char *value)
{
    if (member >= PROP_MEMBERS) return -1;
    snprintf(value, 256, "%s", props_valid ? (char *)props + PROP_FIELD(member) : "");
    return PROP_FIELD(member);
}

/* ---- versions and logging ----------------------------------------------------------------- */

/* Unit count, the size, then ten 12-byte entries {status (A5 = present), 11 characters}: this
 * library's own version; the drivers (EzImage.sys, EzSnap.sys, EzMount.sys) are not installed. */
EXPORT int GetEzImageComponentsVerstion(unsigned char *b)
{
    memset(b, 0, 125);
    b[0] = 1;
    put32(b, 1, 125);
    b[5] = 0xA5;
    memcpy(b + 6, "4.2.0 sim", 9);
    return 1;
}

EXPORT int SetLoggingOptions(unsigned char data, unsigned char errors)
{
    log_data = data != 0;
    log_errors = errors != 0;
    load_units();
    save_settings();
    return 0;
}

EXPORT int SetLogFilePath(const char *path)
{
    load_units();
    char p[PATH_MAX];
    native_path(path, p, sizeof p);
    size_t l = strlen(p);
    while (l > 1 && p[l - 1] == '/') p[--l] = 0;
    snprintf(log_path, sizeof log_path, "%s", p);
    save_settings();
    return 0;
}

/* Request 0 turns the mount driver's log off, 1 on, 2 names its file. */
EXPORT int MountDriverLogingSupport(unsigned char request, const char *path)
{
    load_units();
    if (request == 2) native_path(path, mount_log_path, sizeof mount_log_path);
    else mount_logging = request == 1;
    save_settings();
    return 0;
}
