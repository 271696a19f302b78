/*
 * Stand-in for the Windows API functions that the code declares, for Mono on Linux, and for
 * ScanSnap Home, the scanner's desktop program that the tool drives through WM_COPYDATA.
 * Mono reaches these functions through the dllmap entries of win32.config (see build.sh).
 * Where Linux can do the work it is done (counter, ini files, key state, file operations);
 * functions of hosts and devices this machine lacks answer as a plain workstation would.
 *
 * Who reaches each function:
 *   kernel32 QueryPerformanceCounter/Frequency  001 Logger.WriteLine: every log line
 *   kernel32 GetPrivateProfileString            003 ScanSnapControl.CheckCanScanSnap (Manager version)
 *   kernel32 WritePrivateProfileString          003 ScanSnapControl.CreateScanSnapIniFile (profile, scan)
 *   user32 FindWindow, SendMessage              003 ScanSnapControl Reserve/Release/GetInfo/Scan
 *   user32 GetKeyState                          004 JalnorexFunctionControl: Shift labels, right Ctrl key
 *   user32 SendInput, MapVirtualKeyA,           004 SendKey.SendShiftTab: Shift+Tab to the focused window
 *          GetMessageExtraInfo
 *   user32 FlashWindowEx                        004 Pap05Main: cloud notice window
 *   shlwapi IsOS (#437)                         004 Pap05Main.IsWindowsServer: cloud start-up
 *   winmm PlaySound                             004 UIUtil.JalnorexBeep: every message dialog
 *   netapi32 NetUserGetLocalGroups              002 FwkAccessControllerLogic.IsAdminGroup (login),
 *                                               004 AccessController.IsAdminGroupNoServiceGW (start-up)
 *   mpr WNetGetConnection                       004 ProcessUtil.IsWebDAVSmartStorage (opening files)
 *   shell32 SHFileOperation                     004 JalnorexFileDialog, JalnorexFolderDialog: copy, move, rename, delete
 *   wintrust WinVerifyTrust, ole32 CLSIDFromString  001 JohmonUtil.VerifyFileSignature (refused: nothing is signed)
 * Not here: user32 SetForegroundWindow (004 YurikagoUtil), which nothing calls; GetWindow (004 JalnorexBrowser.WndProc),
 * asked only when a child window of the browser closes, a window Mono's WebBrowser does not give.
 */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <errno.h>
#include <unistd.h>
#include <limits.h>
#include <time.h>
#include <ftw.h>
#include <dlfcn.h>
#include <sys/stat.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>
#include <X11/extensions/XTest.h>

/* ---- kernel32: performance counter, in nanoseconds of the monotonic clock ---- */

int QueryPerformanceCounter(int64_t *count)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    *count = (int64_t)ts.tv_sec * 1000000000 + ts.tv_nsec;
    return 1;
}

int QueryPerformanceFrequency(int64_t *freq)
{
    *freq = 1000000000;
    return 1;
}

/* ---- kernel32: private profile (ini) files ---- */

/* The code builds paths with '\'; MONO_IOMAP lets managed code use them, native code gets '/'. */
static void unix_path(const char *in, char *out)
{
    snprintf(out, PATH_MAX, "%s", in);
    for (char *p = out; *p; p++)
        if (*p == '\\') *p = '/';
}

static char *trim(char *s)
{
    while (*s == ' ' || *s == '\t') s++;
    char *e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
    return s;
}

/* A "[name]" line gives the section name, else NULL. */
static char *section_of(char *s)
{
    char *e = strchr(s, ']');
    if (*s != '[' || !e) return NULL;
    *e = 0;
    return trim(s + 1);
}

/* Finds the value of key in section app (names compared without case); 1 if found. */
static int ini_get(const char *file, const char *app, const char *key, char *out, size_t n)
{
    char path[PATH_MAX], line[4096];
    unix_path(file, path);
    FILE *f = fopen(path, "r");
    int in = 0, found = 0;
    while (f && !found && fgets(line, sizeof line, f)) {
        char *s = trim(line), *sec = section_of(s), *eq = strchr(s, '=');
        if (sec) { in = strcasecmp(sec, app) == 0; continue; }
        if (!in || !eq) continue;
        *eq = 0;
        if (strcasecmp(trim(s), key)) continue;
        char *v = trim(eq + 1);
        size_t len = strlen(v);
        if (len >= 2 && (v[0] == '"' || v[0] == '\'') && v[len - 1] == v[0]) { v[len - 1] = 0; v++; }
        snprintf(out, n, "%s", v);
        found = 1;
    }
    if (f) fclose(f);
    return found;
}

/* Sets key in section app, keeping the other lines; adds the section at the end if missing. */
static int ini_set(const char *file, const char *app, const char *key, const char *val)
{
    char path[PATH_MAX], line[4096], copy[4096], *buf = NULL;
    size_t len = 0;
    unix_path(file, path);
    FILE *f = fopen(path, "r"), *o = open_memstream(&buf, &len);
    int in = 0, seen = 0, done = 0;
    while (f && fgets(line, sizeof line, f)) {
        strcpy(copy, line);
        char *s = trim(copy), *sec = section_of(s), *eq = strchr(s, '=');
        if (sec) {
            if (in && !done) { fprintf(o, "%s=%s\r\n", key, val); done = 1; }
            in = strcasecmp(sec, app) == 0;
            seen |= in;
        } else if (in && !done && eq) {
            *eq = 0;
            if (!strcasecmp(trim(s), key)) { fprintf(o, "%s=%s\r\n", key, val); done = 1; continue; }
        }
        fputs(line, o);
    }
    if (f) fclose(f);
    fflush(o);
    if (len && buf[len - 1] != '\n') fputs("\r\n", o);
    if (!done && !seen) fprintf(o, "[%s]\r\n", app);
    if (!done) fprintf(o, "%s=%s\r\n", key, val);
    fclose(o);
    FILE *w = fopen(path, "wb");
    int ok = w && fwrite(buf, 1, len, w) == len;
    if (w) ok &= fclose(w) == 0;
    free(buf);
    return ok;
}

/* Size is in characters of the caller's buffer; a UTF-8 sequence is never cut in half. */
int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret, int size, const char *file)
{
    if (size <= 0) return 0;
    char v[4096];
    if (!ini_get(file, app, key, v, sizeof v)) snprintf(v, sizeof v, "%s", def ? def : "");
    size_t n = strlen(v);
    if (n > (size_t)size - 1) {
        n = size - 1;
        while (n > 0 && ((unsigned char)v[n] & 0xC0) == 0x80) n--;
    }
    memcpy(ret, v, n);
    ret[n] = 0;
    return (int)n;
}

/* The profile the tool wrote last: ScanSnap Home's stand-in reads its SaveFolder on a scan. */
static char profile[PATH_MAX];

/*
 * The tool passes the file name as a StringBuilder (003 ScanSnapControl.vb), which Mono hands over
 * in a temporary UTF-8 buffer and copies back into the StringBuilder after the call. Mono 6.8's
 * UTF-8 copy-back (mono_string_utf8len_to_builder) first drops every chunk of the StringBuilder but
 * the last one, which keeps its offset: a StringBuilder grown by Append past its first 16
 * characters loses its head, and the next call receives heap garbage as the file name.
 * That copy-back is skipped when the buffer is not valid UTF-8, so the buffer is left holding an
 * invalid byte and the caller's StringBuilder stays as it was (on Windows it is only read).
 */
int WritePrivateProfileString(const char *app, const char *key, const char *val, char *file)
{
    if (!app || !key || !val || !file) return 0;
    int ok = ini_set(file, app, key, val);
    if (ok) snprintf(profile, sizeof profile, "%s", file);
    if (*file) { file[0] = (char)0xFF; file[1] = 0; }
    return ok;
}

/* ---- user32 FindWindow / SendMessage: ScanSnap Home's stand-in ----
 * Its window is a handle above the 29 bits of X window ids, so it is never one of Mono's windows.
 * A message to any other window goes where Mono sends user32's SendMessage: libMonoSupportW.
 * Result codes as the tool reads them: 0 done, 2 bad AppName, 3 control held already,
 * 4 control not held, 5 parameter error, 21 the profile's save folder cannot be used. */
#define SCANSNAP_HWND ((void *)(intptr_t)0x5CA40000)
#define WM_COPYDATA 0x4A

typedef struct { int dwData; int cbData; void *lpData; } COPYDATA;  /* as the tool declares it */
typedef struct { int Mode; char AppName[255]; } SS_NOTIFY;
typedef struct { int Mode; char FileName[255]; } SS_GETINFO;
typedef struct { int Mode; int ScanningSide; char AppName[255]; } SS_SCAN;

static char holder[256];  /* the application holding control, empty when none does */

void *FindWindow(const char *cls, const char *title)
{
    (void)title;
    return cls && !strcmp(cls, "ScanSnap Manager MainWndClass") ? SCANSNAP_HWND : NULL;
}

static int notify(const SS_NOTIFY *m)
{
    char app[256];
    snprintf(app, sizeof app, "%.255s", m->AppName);
    if (!*app) return 2;
    if (m->Mode == 0) {
        if (*holder) return 3;
        strcpy(holder, app);
        return 0;
    }
    if (m->Mode != 1) return 5;
    if (strcmp(holder, app)) return 4;
    *holder = 0;
    return 0;
}

static int save_folder(char *dir)
{
    char v[PATH_MAX];
    if (!*profile || !ini_get(profile, "Scanning", "SaveFolder", v, sizeof v) || !*v) return 0;
    unix_path(v, dir);
    struct stat st;
    return stat(dir, &st) == 0 && S_ISDIR(st.st_mode);
}

/* The info file names the folder the scans go to. */
static int get_info(const SS_GETINFO *m)
{
    char name[256], dir[PATH_MAX];
    snprintf(name, sizeof name, "%.255s", m->FileName);
    if (m->Mode != 0 || !*name) return 5;
    if (!save_folder(dir)) *dir = 0;
    return ini_set(name, "Scanning", "SaveFolder", dir) ? 0 : 5;
}

/* A scan leaves one blank A4 page, as a PDF named by the time, in the profile's SaveFolder. */
static int scan(const SS_SCAN *m)
{
    char app[256], dir[PATH_MAX], path[PATH_MAX + 64], stamp[32];
    snprintf(app, sizeof app, "%.255s", m->AppName);
    if (m->Mode != 0 || (m->ScanningSide != 0 && m->ScanningSide != 1)) return 5;
    if (!*holder || strcmp(holder, app)) return 4;
    if (!save_folder(dir)) return 21;
    time_t now = time(NULL);
    strftime(stamp, sizeof stamp, "%Y%m%d%H%M%S", localtime(&now));
    snprintf(path, sizeof path, "%s/%s.pdf", dir, stamp);
    for (int i = 1; access(path, F_OK) == 0; i++) snprintf(path, sizeof path, "%s/%s_%d.pdf", dir, stamp, i);
    FILE *f = fopen(path, "wb");
    if (!f) return 21;
    static const char *obj[] = {
        "<</Type/Catalog/Pages 2 0 R>>",
        "<</Type/Pages/Kids[3 0 R]/Count 1>>",
        "<</Type/Page/Parent 2 0 R/MediaBox[0 0 595 842]/Resources<<>>>>",
    };
    long off[3];
    fputs("%PDF-1.4\n", f);
    for (int i = 0; i < 3; i++) { off[i] = ftell(f); fprintf(f, "%d 0 obj\n%s\nendobj\n", i + 1, obj[i]); }
    long xref = ftell(f);
    fputs("xref\n0 4\n0000000000 65535 f \n", f);
    for (int i = 0; i < 3; i++) fprintf(f, "%010ld 00000 n \n", off[i]);
    fprintf(f, "trailer\n<</Size 4/Root 1 0 R>>\nstartxref\n%ld\n%%%%EOF\n", xref);
    return fclose(f) == 0 ? 0 : 21;
}

intptr_t SendMessage(void *hwnd, int msg, intptr_t wp, const COPYDATA *cd)
{
    static intptr_t (*mono_send)(void *, int, intptr_t, const void *);
    if (hwnd != SCANSNAP_HWND) {
        void *lib = mono_send ? NULL : dlopen("libMonoSupportW.so", RTLD_LAZY);
        if (lib) mono_send = (intptr_t (*)(void *, int, intptr_t, const void *))dlsym(lib, "SendMessageA");
        return mono_send ? mono_send(hwnd, msg, wp, cd) : 0;
    }
    if (msg != WM_COPYDATA || !cd || !cd->lpData) return 0;
    switch (cd->dwData) {
    case 2: return cd->cbData >= (int)sizeof(SS_NOTIFY) ? notify(cd->lpData) : 5;
    case 5: return cd->cbData >= (int)sizeof(SS_GETINFO) ? get_info(cd->lpData) : 5;
    case 33: return cd->cbData >= (int)sizeof(SS_SCAN) ? scan(cd->lpData) : 5;
    default: return 5;
    }
}

/* ---- user32: the X display, opened on first use; NULL where there is none ---- */

static Display *display(void)
{
    static Display *dpy;
    static int opened;
    if (!opened) { opened = 1; dpy = XOpenDisplay(NULL); }
    return dpy;
}

/* ---- user32 GetKeyState: the key as the X server holds it (0xFF80 while down) ---- */

int GetKeyState(int vk)
{
    KeySym sym[2] = { 0, 0 };
    if (vk == 0x10) { sym[0] = XK_Shift_L; sym[1] = XK_Shift_R; }  /* Keys.ShiftKey */
    else if (vk == 0xA3) sym[0] = XK_Control_R;                    /* Keys.RControlKey */
    else return 0;
    Display *dpy = display();
    if (!dpy) return 0;
    char keys[32];
    XQueryKeymap(dpy, keys);
    for (int i = 0; i < 2 && sym[i]; i++) {
        KeyCode kc = XKeysymToKeycode(dpy, sym[i]);
        if (kc && (keys[kc / 8] & (1 << (kc % 8)))) return (short)0xFF80;
    }
    return 0;
}

/* ---- user32 SendInput: keys typed on the display through the X server's XTEST extension ---- */

/* The virtual keys SendKey sends (VK_SHIFT, VK_TAB): their keysym and their scan code. */
static KeySym vk_keysym(int vk) { return vk == 0x10 ? XK_Shift_L : vk == 0x09 ? XK_Tab : NoSymbol; }

/* MAPVK_VK_TO_VSC (0) gives the scan code; 0 for another key or map type. */
int MapVirtualKeyA(int code, int type) { return type ? 0 : code == 0x10 ? 0x2A : code == 0x09 ? 0x0F : 0; }

intptr_t GetMessageExtraInfo(void) { return 0; }

/* The records as Win32 lays out INPUT: type (Int32) at 0, the KEYBDINPUT (wVk, wScan, dwFlags)
 * in the union at pointer alignment (4 or 8), size cbSize each.
 * Returns the number of keys sent; none without a display or its XTEST extension. */
unsigned SendInput(unsigned n, const unsigned char *inputs, int cbSize)
{
    Display *dpy = display();
    int ev, err, major, minor;
    unsigned sent = 0;
    if (!dpy || cbSize < 12 || !XTestQueryExtension(dpy, &ev, &err, &major, &minor)) return 0;
    for (unsigned i = 0; i < n; i++) {
        const unsigned char *r = inputs + (size_t)i * cbSize;
        int32_t type, flags;
        uint16_t vk;
        memcpy(&type, r, 4);
        memcpy(&vk, r + sizeof(void *), 2);
        memcpy(&flags, r + sizeof(void *) + 4, 4);
        KeyCode kc = type == 1 ? XKeysymToKeycode(dpy, vk_keysym(vk)) : 0;
        if (kc && XTestFakeKeyEvent(dpy, kc, !(flags & 2), CurrentTime)) sent++;  /* KEYEVENTF_KEYUP */
    }
    XFlush(dpy);
    return sent;
}

/* ---- hosts and devices this machine lacks ---- */

/* No window flashes: returns that the window was not shown active. */
int FlashWindowEx(const void *info) { (void)info; return 0; }

/* A workstation: the one question asked is OS_ANYSERVER, answered no. */
int IsOS(int os) { (void)os; return 0; }

/* No sound device: returns as if played. */
int PlaySound(const void *sound, void *hmod, int flags) { (void)sound; (void)hmod; (void)flags; return 1; }

/* The user belongs to no local group. */
int NetUserGetLocalGroups(const void *server, const void *user, int level, int flags, void **buf,
                          int prefmax, int *read, int *total)
{
    (void)server; (void)user; (void)level; (void)flags; (void)prefmax;
    *buf = NULL;
    *read = *total = 0;
    return 0;
}

/* No drive is mapped to the network: ERROR_NOT_CONNECTED. */
int WNetGetConnection(const char *local, char *remote, int *len) { (void)local; (void)remote; (void)len; return 2250; }

/* Nothing here is signed: TRUST_E_NOSIGNATURE. */
int WinVerifyTrust(void *hwnd, const void *action, void *data) { (void)hwnd; (void)action; (void)data; return (int)0x800B0100; }

#pragma pack(push, 1)
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
#pragma pack(pop)

/* "{xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx}" as UTF-16; CO_E_CLASSSTRING when it is not one. */
int CLSIDFromString(const uint16_t *s, GUID *g)
{
    char a[40];
    int i = 0, n = 0;
    unsigned b[8];
    for (; i < 39 && s[i]; i++) a[i] = s[i] < 128 ? (char)s[i] : '?';
    a[i] = 0;
    if (sscanf(a, "{%8x-%4hx-%4hx-%2x%2x-%2x%2x%2x%2x%2x%2x}%n", &g->d1, &g->d2, &g->d3,
               &b[0], &b[1], &b[2], &b[3], &b[4], &b[5], &b[6], &b[7], &n) != 11 || n != 38 || a[38])
        return (int)0x800401F3;
    for (i = 0; i < 8; i++) g->d4[i] = (uint8_t)b[i];
    return 0;
}

/* ---- shell32 SHFileOperation: one source path, as the file and folder dialogs pass it ---- */

typedef struct {  /* natural alignment, as shell32 lays it out in a 64-bit process */
    void *hwnd; int wFunc; const uint16_t *pFrom, *pTo; short fFlags;
    int fAnyOperationsAborted; void *hNameMappings; const uint16_t *lpszProgressTitle;
} SHFILEOP;

static void utf8_path(const uint16_t *w, char *out)
{
    char *o = out, *end = out + PATH_MAX - 4;
    for (; w && *w && o < end; w++) {
        uint32_t c = *w;
        if (c >= 0xD800 && c < 0xDC00 && w[1] >= 0xDC00 && w[1] < 0xE000) c = 0x10000 + ((c - 0xD800) << 10) + (*++w - 0xDC00);
        if (c == '\\') c = '/';
        if (c < 0x80) *o++ = (char)c;
        else if (c < 0x800) { *o++ = (char)(0xC0 | c >> 6); *o++ = (char)(0x80 | (c & 0x3F)); }
        else if (c < 0x10000) { *o++ = (char)(0xE0 | c >> 12); *o++ = (char)(0x80 | (c >> 6 & 0x3F)); *o++ = (char)(0x80 | (c & 0x3F)); }
        else { *o++ = (char)(0xF0 | c >> 18); *o++ = (char)(0x80 | (c >> 12 & 0x3F)); *o++ = (char)(0x80 | (c >> 6 & 0x3F)); *o++ = (char)(0x80 | (c & 0x3F)); }
    }
    *o = 0;
}

static const char *copy_from, *copy_to;

static int copy_one(const char *p, const struct stat *st, int type, struct FTW *ftw)
{
    (void)ftw;
    char dst[PATH_MAX * 2];
    snprintf(dst, sizeof dst, "%s%s", copy_to, p + strlen(copy_from));
    if (type == FTW_D) return mkdir(dst, st->st_mode & 07777) && errno != EEXIST;
    FILE *in = fopen(p, "rb"), *out = in ? fopen(dst, "wb") : NULL;
    char buf[65536];
    size_t n;
    int err = !out;
    while (out && (n = fread(buf, 1, sizeof buf, in)) > 0) err |= fwrite(buf, 1, n, out) != n;
    if (out) err |= fclose(out) != 0;
    if (in) fclose(in);
    return err;
}

static int remove_one(const char *p, const struct stat *st, int type, struct FTW *ftw)
{
    (void)st; (void)type; (void)ftw;
    return remove(p);
}

int SHFileOperation(SHFILEOP *op)
{
    char from[PATH_MAX], to[PATH_MAX];
    utf8_path(op->pFrom, from);
    utf8_path(op->pTo, to);
    op->fAnyOperationsAborted = 0;
    if (!*from) return 0x7C;  /* ERROR_INVALID_NAME */
    switch (op->wFunc) {
    case 1: case 4: return rename(from, to) ? errno : 0;                       /* FO_MOVE, FO_RENAME */
    case 2: copy_from = from; copy_to = to;                                    /* FO_COPY */
        return nftw(from, copy_one, 16, FTW_PHYS) ? (errno ? errno : 1) : 0;
    case 3: return nftw(from, remove_one, 16, FTW_DEPTH | FTW_PHYS) ? errno : 0;  /* FO_DELETE */
    default: return 0x57;  /* ERROR_INVALID_PARAMETER */
    }
}
