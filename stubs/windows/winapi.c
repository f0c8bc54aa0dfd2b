/*
 * Stand-in for the Windows DLLs that MiviVio declares (avicap32, user32, wininet, rasapi32).
 * It is not a device: it plays a capture driver and a dial-up modem so that the program's own
 * code runs under Mono. Only the functions and messages that the program uses are here.
 *
 * Capture: one driver, whose frames are computed pictures that change from frame to frame.
 * Dial-up: the RAS phone book is %SystemRoot%\system32\ras\rasphone.pbk (one [entry] section an
 * entry); a dialled entry is kept in %SystemRoot%\system32\ras\connected until rasphone -h
 * hangs it up.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define WM_CAP_START 0x400
#define WM_CAP_DRIVER_CONNECT (WM_CAP_START + 10)
#define WM_CAP_DRIVER_DISCONNECT (WM_CAP_START + 11)
#define WM_CAP_DRIVER_GET_CAPS (WM_CAP_START + 14)
#define WM_CAP_FILE_SAVEDIB (WM_CAP_START + 25)
#define WM_CAP_DLG_VIDEOFORMAT (WM_CAP_START + 41)
#define WM_CAP_DLG_VIDEOSOURCE (WM_CAP_START + 42)
#define WM_CAP_DLG_VIDEODISPLAY (WM_CAP_START + 43)
#define WM_CAP_SET_PREVIEW (WM_CAP_START + 50)
#define WM_CAP_SET_PREVIEWRATE (WM_CAP_START + 52)
#define WM_CAP_SET_SCALE (WM_CAP_START + 53)
#define WM_CAP_GET_STATUS (WM_CAP_START + 54)
#define WM_CAP_GRAB_FRAME (WM_CAP_START + 60)

#define FRAME_WIDTH 320
#define FRAME_HEIGHT 240

typedef struct {
    uint32_t wDeviceIndex;
    int32_t fHasOverlay, fHasDlgVideoSource, fHasDlgVideoFormat, fHasDlgVideoDisplay;
    int32_t fCaptureInitialized, fDriverSuppliesPalettes;
    void *hVideoIn, *hVideoOut, *hVideoExtIn, *hVideoExtOut;
} CAPDRIVERCAPS;

typedef struct {
    uint32_t uiImageWidth, uiImageHeight;
    int32_t fLiveWindow, fOverlayWindow, fScale;
    int32_t ptScrollX, ptScrollY;
    int32_t fUsingDefaultPalette, fAudioHardware, fCapFileExists;
    uint32_t dwCurrentVideoFrame, dwCurrentVideoFramesDropped, dwCurrentWaveSamples, dwCurrentTimeElapsedMS;
    void *hPalCurrent;
    int32_t fCapturingNow;
    uint32_t dwReturn, wNumVideoAllocated, wNumAudioAllocated;
} CAPSTATUS;

static int32_t windows;       /* last capture window handle given out */
static int32_t connected = -1; /* driver index connected to the window, -1 for none */
static int32_t preview, scale;
static uint32_t frames;

int capGetDriverDescriptionA(int index, char *name, int cbName, char *ver, int cbVer)
{
    if (index != 0) return 0;
    snprintf(name, cbName, "Stand-in capture driver (no device)");
    snprintf(ver, cbVer, "1.0");
    return 1;
}

intptr_t capCreateCaptureWindowA(const char *title, int style, int x, int y, int w, int h, intptr_t parent, int id)
{
    return 0x100 + ++windows;
}

int DestroyWindow(intptr_t hwnd)
{
    if ((int32_t)hwnd == 0x100 + windows) connected = -1;
    return 1;
}

static void put32(unsigned char *p, uint32_t v)
{
    p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24;
}

/* A 24-bit bottom-up BMP: colour bands that move with the frame number. */
static int save_dib(const char *path)
{
    int row = (FRAME_WIDTH * 3 + 3) & ~3;
    uint32_t size = 54 + row * FRAME_HEIGHT;
    unsigned char header[54] = { 'B', 'M' };
    unsigned char *line = calloc(row, 1);
    FILE *f = fopen(path, "wb");
    if (f == NULL || line == NULL) { free(line); if (f) fclose(f); return 0; }
    put32(header + 2, size); put32(header + 10, 54); put32(header + 14, 40);
    put32(header + 18, FRAME_WIDTH); put32(header + 22, FRAME_HEIGHT);
    header[26] = 1; header[28] = 24; put32(header + 34, row * FRAME_HEIGHT);
    fwrite(header, 1, sizeof header, f);
    for (int y = 0; y < FRAME_HEIGHT; y++) {
        for (int x = 0; x < FRAME_WIDTH; x++) {
            line[x * 3] = (unsigned char)(x + frames * 8);
            line[x * 3 + 1] = (unsigned char)(y + frames * 4);
            line[x * 3 + 2] = (unsigned char)((x ^ y) + frames * 16);
        }
        fwrite(line, 1, row, f);
    }
    free(line);
    return fclose(f) == 0;
}

intptr_t SendMessageA(intptr_t hwnd, int msg, intptr_t wParam, intptr_t lParam)
{
    int ours = (int32_t)hwnd == 0x100 + windows && windows > 0;
    int live = ours && connected >= 0;
    switch (msg) {
    case WM_CAP_DRIVER_CONNECT:
        if (!ours || (int32_t)wParam != 0) return 0;
        connected = 0;
        return 1;
    case WM_CAP_DRIVER_DISCONNECT:
        if (!live) return 0;
        connected = -1;
        preview = 0;
        return 1;
    case WM_CAP_SET_PREVIEW:
        if (live) preview = (int32_t)wParam != 0;
        return live;
    case WM_CAP_SET_SCALE:
        if (live) scale = (int32_t)wParam != 0;
        return live;
    case WM_CAP_SET_PREVIEWRATE:
    case WM_CAP_DLG_VIDEOFORMAT:
    case WM_CAP_DLG_VIDEOSOURCE:
    case WM_CAP_DLG_VIDEODISPLAY:
        return live;
    case WM_CAP_DRIVER_GET_CAPS: {
        CAPDRIVERCAPS caps = { 0, 0, 1, 1, 1, 1, 0 };
        if (!live) return 0;
        memcpy((void *)lParam, &caps, (size_t)wParam < sizeof caps ? (size_t)wParam : sizeof caps);
        return 1;
    }
    case WM_CAP_GET_STATUS: {
        CAPSTATUS status = { FRAME_WIDTH, FRAME_HEIGHT, preview, 0, scale };
        if (!live) return 0;
        status.dwCurrentVideoFrame = frames;
        memcpy((void *)lParam, &status, (size_t)wParam < sizeof status ? (size_t)wParam : sizeof status);
        return 1;
    }
    case WM_CAP_GRAB_FRAME:
        if (live) frames++;
        return live;
    case WM_CAP_FILE_SAVEDIB:
        return live && save_dib((const char *)lParam);
    }
    return 0;
}

/* Dial-up */

#define INTERNET_CONNECTION_MODEM 1
#define INTERNET_CONNECTION_LAN 2
#define ERROR_BUFFER_TOO_SMALL 603
#define ERROR_CANNOT_FIND_PHONEBOOK_ENTRY 623
#define RAS_MaxEntryName 256
#define MAX_PATH 260

typedef struct {
    int32_t dwSize;
    uint16_t szEntryName[RAS_MaxEntryName + 2];
    int32_t dwFlags;
    uint16_t szPhonebookPath[MAX_PATH + 1];
} RASENTRYNAMEW;

static void ras_path(char *buf, size_t len, const char *file)
{
    const char *root = getenv("SystemRoot");
    snprintf(buf, len, "%s/system32/ras/%s", root ? root : ".", file);
}

/* Reads the section names of the phone book into names (at most max); returns how many. */
static int read_phonebook(char names[][RAS_MaxEntryName + 1], int max)
{
    char path[1024], line[512];
    int n = 0;
    ras_path(path, sizeof path, "rasphone.pbk");
    FILE *f = fopen(path, "r");
    if (f == NULL) return 0;
    while (fgets(line, sizeof line, f)) {
        char *end = strchr(line, ']');
        if (line[0] != '[' || end == NULL) continue;
        *end = 0;
        if (n < max) snprintf(names[n], RAS_MaxEntryName + 1, "%s", line + 1);
        n++;
    }
    fclose(f);
    return n;
}

static int connected_entry(char *name, size_t len)
{
    char path[1024];
    ras_path(path, sizeof path, "connected");
    FILE *f = fopen(path, "r");
    if (f == NULL) return 0;
    int ok = fgets(name, (int)len, f) != NULL;
    fclose(f);
    return ok;
}

int InternetGetConnectedState(int32_t *flags, int reserved)
{
    char name[RAS_MaxEntryName + 1];
    *flags = connected_entry(name, sizeof name) ? INTERNET_CONNECTION_MODEM : INTERNET_CONNECTION_LAN;
    return 1;
}

int InternetDial(intptr_t parent, const char *entry, int flags, int32_t *connection, int reserved)
{
    char names[64][RAS_MaxEntryName + 1], path[1024];
    int n = read_phonebook(names, 64);
    for (int i = 0; i < n && i < 64; i++) {
        if (entry == NULL || strcmp(names[i], entry) != 0) continue;
        ras_path(path, sizeof path, "connected");
        FILE *f = fopen(path, "w");
        if (f == NULL) return ERROR_CANNOT_FIND_PHONEBOOK_ENTRY;
        fputs(entry, f);
        fclose(f);
        *connection = i + 1;
        return 0;
    }
    return ERROR_CANNOT_FIND_PHONEBOOK_ENTRY;
}

int RasEnumEntries(const void *reserved, const void *phonebook, RASENTRYNAMEW *entries, int32_t *cb, int32_t *count)
{
    char names[64][RAS_MaxEntryName + 1], path[1024];
    int n = read_phonebook(names, 64);
    if (n > 64) n = 64;
    if (*cb < (int32_t)(n * sizeof(RASENTRYNAMEW))) {
        *cb = n * sizeof(RASENTRYNAMEW);
        *count = n;
        return ERROR_BUFFER_TOO_SMALL;
    }
    ras_path(path, sizeof path, "rasphone.pbk");
    for (int i = 0; i < n; i++) {
        memset(&entries[i], 0, sizeof entries[i]);
        entries[i].dwSize = sizeof(RASENTRYNAMEW);
        for (int k = 0; names[i][k] && k < RAS_MaxEntryName; k++) entries[i].szEntryName[k] = (unsigned char)names[i][k];
        for (int k = 0; path[k] && k < MAX_PATH; k++) entries[i].szPhonebookPath[k] = (unsigned char)path[k];
    }
    *cb = n * sizeof(RASENTRYNAMEW);
    *count = n;
    return 0;
}
