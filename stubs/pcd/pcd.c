/*
 * Stand-in for the PG5 communication libraries ScommDll52.dll and Sload52.dll (Windows DLLs of
 * the PG5 installation), emulating ONE PCD controller. Only the entries that NGTrace2's
 * NativeMethods calls are exported, with its parameters and structure layouts; results are the
 * PCD_* codes of NativeMethods.
 *
 * The PCD's memory is a plain text file named by the environment variable NGTRACE_PCD_MEMORY
 * (format in README.md). It is loaded at connect and read again whenever it has changed; register
 * and data block writes, Run and Restart are appended to it. Every value read comes from it.
 * Built once by build.sh, as ScommDll52.dll; src/App.config maps Sload52.dll's entry to it.
 */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

enum { PCD_OK = 0, PCD_NAK = 1, PCD_NORESP = 6, PCD_NODCD = 8, PCD_BADPARM = 10,
       PCD_CANTOPEN = 17, PCD_BADFILE = 20, PCD_NOTOPEN = 35 };

typedef struct { uint16_t SbusStation, FdlStation, TcpPort; uint32_t IpAddress; } tagREQSTATION;

typedef struct {
    int16_t Port, Device;
    int32_t bPguMode;
    uint32_t SbusMode, Protocol, BaudRate, TsDelay, TnDelay, Timeout, BreakLen, UartFifoLen;
    int32_t bDontClose, bPortOpen, bConnected;
    uint32_t dwType;
    char Channel[64], Section[64];
    uint32_t ModeToTry, Cpu;
    int32_t bAutoStn;
    uint32_t Retry;
    char DeviceName[64];
    int32_t bUseModem, bAutoAnswer;
    char PhoneNumber[64];
    uint32_t CountryCode, AreaCode;
    char Location[64];
    int32_t bUseDialing;
    uint32_t DialRetry;
    int32_t bBues;
    void *hPWDlgParentWnd;
    tagREQSTATION ReqStation;
    int16_t SrcSap, DstSap, BDstSap;
    int8_t Reserved[70];
} tagPCDOPENDATA;

typedef struct {
    uint8_t SerialNumber[8], MACAddress[8];
    char szFWVersion[16], szSystemName[32], szFabDate[16];
    uint8_t spare[8 * 18];
} PCD_ONBOARDINFO;

/* ---- the PCD ---- */

#define MAX_REGISTERS 16384
#define MAX_DBS 64
#define TEXT_LEN 32

typedef struct { int number, size; int32_t *items; } datablock;

static int32_t registers[MAX_REGISTERS];
static datablock dbs[MAX_DBS];
static int db_count, station, status, connected;
static char system_name[TEXT_LEN], firmware[TEXT_LEN], fab_date[TEXT_LEN];
static uint32_t serial;
static uint8_t mac[6];
static struct stat loaded;

static const char *status_names[] = { "OFFLINE", "DISCONN", "RUN", "STOP", "HALT", "CRUN",
                                      "BADSTAT", "CSTOP", "TRACE", "FWBOOT" };

static const char *memory_file(void) { return getenv("NGTRACE_PCD_MEMORY"); }

static datablock *find_db(int number, int create)
{
    for (int i = 0; i < db_count; i++)
        if (dbs[i].number == number) return &dbs[i];
    if (!create || db_count == MAX_DBS) return NULL;
    dbs[db_count].number = number;
    return &dbs[db_count++];
}

static void set_db_size(datablock *db, int size)
{
    if (size <= db->size) return;
    db->items = realloc(db->items, size * sizeof(int32_t));
    memset(db->items + db->size, 0, (size - db->size) * sizeof(int32_t));
    db->size = size;
}

/* A value is a decimal or 0x hex number, or four characters in quotes packed first byte high. */
static int parse_value(const char *s, int32_t *value)
{
    if (s[0] == '\'') {
        uint32_t v = 0;
        for (int i = 1; i <= 4; i++) v = (v << 8) | (uint8_t)(s[i] == '\'' || !s[i] ? 0 : s[i]);
        *value = (int32_t)v;
        return 1;
    }
    char *end;
    long long v = strtoll(s, &end, 0);
    *value = (int32_t)v;
    return end != s;
}

static void parse_line(char *line)
{
    char *comment = strpbrk(line, ";#");
    if (comment) *comment = 0;
    char *tok[40];
    int n = 0;
    for (char *t = strtok(line, " \t\r\n"); t && n < 40; t = strtok(NULL, " \t\r\n")) tok[n++] = t;
    if (n < 2) return;

    if (!strcasecmp(tok[0], "STATION")) station = atoi(tok[1]);
    else if (!strcasecmp(tok[0], "SERIAL")) serial = (uint32_t)strtoul(tok[1], NULL, 16);
    else if (!strcasecmp(tok[0], "SYSTEMNAME")) snprintf(system_name, TEXT_LEN, "%s", tok[1]);
    else if (!strcasecmp(tok[0], "FIRMWARE")) snprintf(firmware, TEXT_LEN, "%s", tok[1]);
    else if (!strcasecmp(tok[0], "DATE")) snprintf(fab_date, TEXT_LEN, "%s", tok[1]);
    else if (!strcasecmp(tok[0], "MAC")) {
        unsigned int b[6] = { 0 };
        sscanf(tok[1], "%x:%x:%x:%x:%x:%x", &b[0], &b[1], &b[2], &b[3], &b[4], &b[5]);
        for (int i = 0; i < 6; i++) mac[i] = (uint8_t)b[i];
    } else if (!strcasecmp(tok[0], "STATUS")) {
        const char *name = strncasecmp(tok[1], "PCD_", 4) ? tok[1] : tok[1] + 4;
        status = isdigit((unsigned char)name[0]) ? atoi(name) : status;
        for (int i = 0; i < 10; i++)
            if (!strcasecmp(name, status_names[i])) status = i;
    } else if (!strcasecmp(tok[0], "R") && n > 3 && !strcmp(tok[2], "=")) {
        int addr = atoi(tok[1]);
        for (int i = 3; i < n && addr >= 0 && addr < MAX_REGISTERS; i++, addr++)
            parse_value(tok[i], &registers[addr]);
    } else if (!strcasecmp(tok[0], "DB") && n > 3 && !strcasecmp(tok[2], "SIZE")) {
        datablock *db = find_db(atoi(tok[1]), 1);
        if (db) set_db_size(db, atoi(tok[3]));
    } else if (!strcasecmp(tok[0], "DB") && n > 3) {
        int first = !strcmp(tok[2], "=") ? 3 : 4;
        int offset = first == 3 ? 0 : atoi(tok[2]);
        datablock *db = find_db(atoi(tok[1]), 1);
        if (!db || first >= n || offset < 0) return;
        set_db_size(db, offset + n - first);
        for (int i = first; i < n; i++) parse_value(tok[i], &db->items[offset + i - first]);
    }
}

/* Loads the memory file again when it changed since it was last read. */
static int refresh(void)
{
    const char *path = memory_file();
    struct stat st;
    if (!path || stat(path, &st) != 0) return 0;
    if (st.st_mtim.tv_sec == loaded.st_mtim.tv_sec && st.st_mtim.tv_nsec == loaded.st_mtim.tv_nsec
        && st.st_size == loaded.st_size) return 1;
    FILE *f = fopen(path, "r");
    if (!f) return 0;
    memset(registers, 0, sizeof registers);
    for (int i = 0; i < db_count; i++) free(dbs[i].items);
    memset(dbs, 0, sizeof dbs);
    db_count = station = status = 0;
    serial = 0;
    system_name[0] = firmware[0] = fab_date[0] = 0;
    memset(mac, 0, sizeof mac);
    char line[4096];
    while (fgets(line, sizeof line, f)) parse_line(line);
    fclose(f);
    loaded = st;
    return 1;
}

/* Appends a line to the memory file; it is applied at the next reload like any other line. */
static void save(const char *prefix, int count, const int32_t *values)
{
    FILE *f = fopen(memory_file(), "a");
    if (!f) return;
    fputs(prefix, f);
    for (int i = 0; i < count; i++) fprintf(f, " %d", values[i]);
    fputc('\n', f);
    fclose(f);
}

static int ready(int conn) { return conn == 1 && connected && refresh(); }

/* ---- channel setup in ini files ---- */

/* Opens an ini file as the Windows file API does, taking a backslash as a folder separator. */
static FILE *open_ini(const char *file, const char *mode)
{
    char path[1024];
    snprintf(path, sizeof path, "%s", file);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return fopen(path, mode);
}

static int ini_get(const char *file, const char *section, const char *key, char *value, int size)
{
    FILE *f = open_ini(file, "r");
    if (!f) return 0;
    char line[1024];
    int in_section = 0, found = 0;
    while (!found && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0] == '[') {
            char *end = strchr(line, ']');
            if (end) *end = 0;
            in_section = !strcasecmp(line + 1, section);
        } else if (in_section) {
            char *eq = strchr(line, '=');
            if (eq && (size_t)(eq - line) == strlen(key) && !strncasecmp(line, key, strlen(key))) {
                snprintf(value, size, "%s", eq + 1);
                found = 1;
            }
        }
    }
    fclose(f);
    return found;
}

static int ini_get_int(const char *file, const char *section, const char *key)
{
    char value[64] = "0";
    ini_get(file, section, key, value, sizeof value);
    return atoi(value);
}

static int ini_set(const char *file, const char *section, const char *key, const char *value)
{
    char *text = NULL, *out;
    long len = 0;
    FILE *f = open_ini(file, "rb");
    if (f) {
        fseek(f, 0, SEEK_END);
        len = ftell(f);
        rewind(f);
        text = malloc(len + 1);
        len = (long)fread(text, 1, len, f);
        fclose(f);
    }
    out = malloc(len + strlen(section) + strlen(key) + strlen(value) + 16);
    long o = 0;
    int in_section = 0, seen_section = 0, done = 0;
    for (long p = 0; p < len;) {
        long e = p;
        while (e < len && text[e] != '\n') e++;
        char line[1024];
        snprintf(line, sizeof line, "%.*s", (int)(e - p), text + p);
        line[strcspn(line, "\r")] = 0;
        if (line[0] == '[') {
            if (in_section && !done) { o += sprintf(out + o, "%s=%s\n", key, value); done = 1; }
            char *end = strchr(line, ']');
            in_section = end && (size_t)(end - line - 1) == strlen(section) && !strncasecmp(line + 1, section, strlen(section));
            seen_section |= in_section;
        } else if (in_section && !done && !strncasecmp(line, key, strlen(key)) && line[strlen(key)] == '=') {
            o += sprintf(out + o, "%s=%s\n", key, value);
            done = 1;
            p = e + 1;
            continue;
        }
        memcpy(out + o, text + p, e - p);
        o += e - p;
        out[o++] = '\n';
        p = e + 1;
    }
    if (!done) {
        /* The key is appended to the section when it is the last one, or in a new section. */
        if (!seen_section) o += sprintf(out + o, "[%s]\n", section);
        o += sprintf(out + o, "%s=%s\n", key, value);
    }
    f = open_ini(file, "wb");
    if (f) { fwrite(out, 1, o, f); fclose(f); }
    free(text);
    free(out);
    return f != NULL;
}

static int read_setup(const char *file, const char *section, tagPCDOPENDATA *d)
{
    if (!file || !ini_get(file, section, "Channel", d->Channel, sizeof d->Channel)) return PCD_BADFILE;
    snprintf(d->Section, sizeof d->Section, "%s", section);
    d->DeviceName[0] = d->PhoneNumber[0] = d->Location[0] = 0;
    ini_get(file, section, "DeviceName", d->DeviceName, sizeof d->DeviceName);
    ini_get(file, section, "PhoneNumber", d->PhoneNumber, sizeof d->PhoneNumber);
    ini_get(file, section, "Location", d->Location, sizeof d->Location);
    d->ReqStation.SbusStation = (uint16_t)ini_get_int(file, section, "Station");
    d->ReqStation.FdlStation = (uint16_t)ini_get_int(file, section, "FdlStation");
    d->bAutoStn = ini_get_int(file, section, "AutoStation");
    d->Cpu = ini_get_int(file, section, "CPU");
    d->Retry = ini_get_int(file, section, "Retry");
    d->bDontClose = ini_get_int(file, section, "DontClose");
    d->bPguMode = ini_get_int(file, section, "PguMode");
    d->CountryCode = ini_get_int(file, section, "CountryCode");
    d->AreaCode = ini_get_int(file, section, "AreaCode");
    d->bUseDialing = ini_get_int(file, section, "UseDialing");
    return PCD_OK;
}

int PcdRdChanSetupFromIni(const char *iniFile, const char *appName, tagPCDOPENDATA *d)
{
    return read_setup(iniFile, appName, d);
}

int PcdRdChanSetupFromIniEx(const char *channelIniFile, const char *iniFile, const char *appName, tagPCDOPENDATA *d)
{
    (void)channelIniFile;
    return read_setup(iniFile, appName, d);
}

int PcdWrChanSetupToIni(const char *iniFile, const char *section, tagPCDOPENDATA *d)
{
    char n[16][16];
    const char *keys[] = { "Channel", "DeviceName", "PhoneNumber", "Location", "Station", "FdlStation", "AutoStation",
                           "CPU", "Retry", "DontClose", "PguMode", "CountryCode", "AreaCode", "UseDialing" };
    int ints[] = { d->ReqStation.SbusStation, d->ReqStation.FdlStation, d->bAutoStn, (int)d->Cpu, (int)d->Retry,
                   d->bDontClose, d->bPguMode, (int)d->CountryCode, (int)d->AreaCode, d->bUseDialing };
    const char *values[14] = { d->Channel, d->DeviceName, d->PhoneNumber, d->Location };
    for (int i = 0; i < 10; i++) { snprintf(n[i], sizeof n[i], "%d", ints[i]); values[4 + i] = n[i]; }
    for (int i = 0; i < 14; i++)
        if (!ini_set(iniFile, section, keys[i], values[i])) return PCD_BADFILE;
    return PCD_OK;
}

/* ---- connection ---- */

int PcdConnectChannel(int *connNum, tagPCDOPENDATA *d, int word, int wind)
{
    (void)word; (void)wind;
    if (!d->Channel[0]) return PCD_NODCD;
    /* The emulated PCD is on this machine: a socket channel reaches it only at a local address. */
    if (!strcasecmp(d->Channel, "SOCKET") && strcmp(d->DeviceName, "127.0.0.1") && strcasecmp(d->DeviceName, "localhost"))
        return PCD_NORESP;
    loaded.st_size = -1;
    if (!refresh()) return PCD_CANTOPEN;
    if (!d->bAutoStn && d->ReqStation.SbusStation != station) return PCD_NORESP;
    connected = 1;
    *connNum = 1;
    return PCD_OK;
}

int PcdDisconnectChannel(int conn, int word, int wind)
{
    (void)word; (void)wind;
    if (conn != 1) return PCD_NOTOPEN;
    connected = 0;
    return PCD_OK;
}

int PcdComClose(int conn, int word, int wind) { (void)conn; (void)word; (void)wind; return PCD_OK; }

int PcdRdStation(int conn, int *st)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    *st = station;
    return PCD_OK;
}

int PcdSetStation(int conn, int st) { return !ready(conn) ? PCD_NOTOPEN : st == station ? PCD_OK : PCD_NORESP; }

int PcdSetStationEx(int conn, int st, const char *extra) { (void)extra; return PcdSetStation(conn, st); }

int PcdRdStatus(int conn, int cpu, int *st)
{
    (void)cpu;
    if (!ready(conn)) return PCD_NOTOPEN;
    *st = status;
    return PCD_OK;
}

static int set_status(int conn, int st)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    char line[32];
    snprintf(line, sizeof line, "STATUS %s", status_names[st]);
    save(line, 0, NULL);
    status = st;
    return PCD_OK;
}

int PcdRun(int conn, int cpu) { (void)cpu; return set_status(conn, 2); }

int PcdRestart(int conn, int cpu, int type) { (void)cpu; (void)type; return set_status(conn, 2); }

/* ---- registers and data blocks; type 82 ('R') is the only medium NGTrace2 reads ---- */

int PcdRdRTC(int conn, int type, int address, int count, int32_t *values)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    if (type != 'R' || address < 0 || count < 1 || address + count > MAX_REGISTERS) return PCD_BADPARM;
    memcpy(values, registers + address, count * sizeof(int32_t));
    return PCD_OK;
}

int PcdWrRTC(int conn, int type, int address, int count, const int32_t *values)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    if (type != 'R' || address < 0 || count < 1 || address + count > MAX_REGISTERS) return PCD_BADPARM;
    char prefix[32];
    snprintf(prefix, sizeof prefix, "R %d =", address);
    save(prefix, count, values);
    memcpy(registers + address, values, count * sizeof(int32_t));
    return PCD_OK;
}

int PcdRdDBItem(int conn, int number, int offset, int *count, int32_t *values)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    datablock *db = find_db(number, 0);
    if (!db || offset < 0 || *count < 0 || offset + *count > db->size) return PCD_NAK;
    memcpy(values, db->items + offset, *count * sizeof(int32_t));
    return PCD_OK;
}

int PcdWrDBItem(int conn, int number, int offset, int count, const int32_t *values)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    datablock *db = find_db(number, 0);
    if (!db || offset < 0 || count < 1 || offset + count > db->size) return PCD_NAK;
    char prefix[32];
    snprintf(prefix, sizeof prefix, "DB %d %d =", number, offset);
    save(prefix, count, values);
    memcpy(db->items + offset, values, count * sizeof(int32_t));
    return PCD_OK;
}

/* Sload52.dll's _PcdGetOnboardInfo@8, mapped to this name in NGTrace2.exe.config. */
int PcdGetOnboardInfo(int conn, PCD_ONBOARDINFO *info)
{
    if (!ready(conn)) return PCD_NOTOPEN;
    memset(info, 0, sizeof *info);
    for (int i = 0; i < 4; i++) info->SerialNumber[4 + i] = (uint8_t)(serial >> (8 * i));
    memcpy(info->MACAddress, mac, sizeof mac);
    snprintf(info->szFWVersion, sizeof info->szFWVersion, "%s", firmware);
    snprintf(info->szSystemName, sizeof info->szSystemName, "%s", system_name);
    snprintf(info->szFabDate, sizeof info->szFabDate, "%s", fab_date);
    return PCD_OK;
}
