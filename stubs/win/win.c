/* Stand-in for the Windows system DLLs user32, kernel32, shell32 and shlwapi as DALDATOR.Core
 * (and the parts that use the same calls) declares them. Mono maps those DLL names to this
 * library through <dllmap> entries in the assembly's .dll.config (DALDATOR.Core.dll.config).
 * Each function does what it can do on Linux: memory figures come from sysinfo(2), a working-set
 * trim returns freed heap memory, paths are compacted with an ellipsis; the window, menu and
 * cursor calls answer as Windows does when there is no such window, menu or cursor. */
#include <malloc.h>
#include <stdint.h>
#include <string.h>
#include <sys/sysinfo.h>

/* ---- kernel32 ---------------------------------------------------------------------------- */

typedef struct { uint32_t dwLength, dwMemoryLoad, dwTotalPhys, dwAvailPhys, dwTotalPageFile,
                 dwAvailPageFile, dwTotalVirtual, dwAvailVirtual; } MEMORYSTATUS;
typedef struct { uint32_t dwLength, dwMemoryLoad; uint64_t ullTotalPhys, ullAvailPhys,
                 ullTotalPageFile, ullAvailPageFile, ullTotalVirtual, ullAvailVirtual,
                 ullAvailExtendedVirtual; } MEMORYSTATUSEX;

static int read_memory(uint64_t v[6], uint32_t *load)
{
    struct sysinfo si;
    if (sysinfo(&si) != 0) return 0;
    uint64_t unit = si.mem_unit ? si.mem_unit : 1;
    v[0] = (uint64_t)si.totalram * unit;                        /* total physical */
    v[1] = ((uint64_t)si.freeram + si.bufferram) * unit;        /* available physical */
    v[2] = v[0] + (uint64_t)si.totalswap * unit;                /* commit limit: RAM + swap */
    v[3] = v[1] + (uint64_t)si.freeswap * unit;
    v[4] = sizeof(void *) == 8 ? (1ULL << 47) : (1ULL << 31);   /* user address space */
    v[5] = v[4] - v[0] + v[1] > v[4] ? v[4] : v[4] - (v[0] - v[1]);
    *load = v[0] ? (uint32_t)(100 - (v[1] * 100) / v[0]) : 0;
    return 1;
}

int GlobalMemoryStatusEx(MEMORYSTATUSEX *m)
{
    uint64_t v[6]; uint32_t load;
    if (!m || !read_memory(v, &load)) return 0;
    m->dwMemoryLoad = load;
    m->ullTotalPhys = v[0]; m->ullAvailPhys = v[1];
    m->ullTotalPageFile = v[2]; m->ullAvailPageFile = v[3];
    m->ullTotalVirtual = v[4]; m->ullAvailVirtual = v[5];
    m->ullAvailExtendedVirtual = 0;
    return 1;
}

/* The 32-bit call clamps every figure to 2 GiB - 1, so a signed 32-bit field stays positive. */
static uint32_t clamp(uint64_t x) { return x > 0x7fffffffULL ? 0x7fffffffU : (uint32_t)x; }

void GlobalMemoryStatus(MEMORYSTATUS *m)
{
    uint64_t v[6]; uint32_t load;
    if (!m || !read_memory(v, &load)) return;
    m->dwLength = sizeof(MEMORYSTATUS);
    m->dwMemoryLoad = load;
    m->dwTotalPhys = clamp(v[0]); m->dwAvailPhys = clamp(v[1]);
    m->dwTotalPageFile = clamp(v[2]); m->dwAvailPageFile = clamp(v[3]);
    m->dwTotalVirtual = clamp(v[4]); m->dwAvailVirtual = clamp(v[5]);
}

/* (-1, -1) asks Windows to trim the working set; here the heap's free memory is returned. */
int SetProcessWorkingSetSize(void *process, intptr_t min, intptr_t max)
{
    (void)process; (void)min; (void)max;
    malloc_trim(0);
    return 1;
}

/* ---- user32: no Win32 windows, menus or system cursors exist under X11 -------------------- */

void *GetActiveWindow(void) { return 0; }                 /* no Win32 window is active */
void *GetCursor(void) { return 0; }                       /* no Win32 cursor is set */
int SetSystemCursor(void *cursor, int id) { (void)cursor; (void)id; return 0; }
void *LoadCursorFromFileA(const char *file) { (void)file; return 0; }
intptr_t GetSystemMenu(intptr_t hwnd, int revert) { (void)hwnd; (void)revert; return 0; }
int RemoveMenu(intptr_t menu, int pos, int flags) { (void)menu; (void)pos; (void)flags; return 0; }
int EnableMenuItem(void *menu, int id, int enable) { (void)menu; (void)id; (void)enable; return -1; }

/* ---- shell32: there is no shell to tell about changed file associations ------------------- */

void SHChangeNotify(int eventId, int flags, intptr_t item1, intptr_t item2)
{ (void)eventId; (void)flags; (void)item1; (void)item2; }

/* ---- shlwapi: PathCompactPathEx --------------------------------------------------------------
 * Writes path into out, shortened to at most max-1 characters: the file name is kept and the
 * front of the folder part is replaced by "..."; a file name that is itself too long is cut and
 * ends in "...". */
#define COMPACT(NAME, CH, LEN, CPY, SEP, DOTS)                                                     \
int NAME(CH *out, const CH *path, unsigned max, unsigned reserved)                                 \
{                                                                                                   \
    (void)reserved;                                                                                 \
    if (!out || !path || max == 0) return 0;                                                        \
    size_t n = LEN(path), room = max - 1;                                                           \
    if (n <= room) { CPY(out, path, n); out[n] = 0; return 1; }                                     \
    const CH *name = path + n;                                                                      \
    while (name > path && name[-1] != SEP('\\') && name[-1] != SEP('/')) name--;                    \
    size_t nn = LEN(name);                                                                          \
    if (room < 3) { size_t k; for (k = 0; k < room; k++) out[k] = SEP('.'); out[room] = 0; return 1; } \
    if (nn + 4 > room) {                                                                            \
        CPY(out, name, room - 3); CPY(out + room - 3, DOTS, 3); out[room] = 0; return 1;            \
    }                                                                                               \
    size_t head = room - nn - 4;                                                                    \
    CPY(out, path, head); CPY(out + head, DOTS, 3); out[head + 3] = name[-1];                       \
    CPY(out + head + 4, name, nn); out[room] = 0; return 1;                                         \
}
#define CHA(c) ((char)(c))
#define CHW(c) ((uint16_t)(c))
static void cpya(char *d, const char *s, size_t n) { memcpy(d, s, n); }
static void cpyw(uint16_t *d, const uint16_t *s, size_t n) { memcpy(d, s, n * sizeof(uint16_t)); }
static size_t len16(const uint16_t *s) { size_t n = 0; while (s[n]) n++; return n; }
static const uint16_t dots16[] = { '.', '.', '.', 0 };
COMPACT(PathCompactPathExA, char, strlen, cpya, CHA, "...")
COMPACT(PathCompactPathExW, uint16_t, len16, cpyw, CHW, dots16)   /* UTF-16, as Mono passes wide strings */
int PathCompactPathEx(char *out, const char *path, unsigned max, unsigned reserved)
{ return PathCompactPathExA(out, path, max, reserved); }
