/* Stand-in for the Windows API under Mono (see README): the three functions of kernel32, user32
 * and comdlg32 that WP Validator declares and calls, mapped here by wp.exe.config. */
#include <stdio.h>
#include <string.h>
#include <time.h>

#define STATUS_TIMEOUT 0x102
#define SLICE_MS 5

unsigned int GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (unsigned int)(t.tv_sec * 1000 + t.tv_nsec / 1000000);
}

/* Waits one short slice of the time left: nCount while time remains, so that the caller pumps
 * its messages and waits again, STATUS_TIMEOUT once the time is up. */
int MsgWaitForMultipleObjects(int nCount, int *pHandles, int fWaitAll, int dwMilliseconds, int dwWakeMask)
{
    int ms = dwMilliseconds < SLICE_MS ? dwMilliseconds : SLICE_MS;
    struct timespec t = { 0, (ms > 0 ? ms : 0) * 1000000L };
    nanosleep(&t, NULL);
    return dwMilliseconds > SLICE_MS ? nCount : STATUS_TIMEOUT;
}

/* Laid out as the OPENFILENAME Structure of W32_FILE.VB. */
typedef struct {
    int lStructSize, hwndOwner, hInstance;
    char *lpstrFilter;
    int lpstrCustomFilter, nMaxCustFilter, nFilterIndex;
    char *lpstrFile;
    int nMaxFile;
    char *lpstrFileTitle;
    int nMaxFileTitle;
    char *lpstrInitialDir, *lpstrTitle;
    int flags;
    short nFileOffset, nFileExtension;
    char *lpstrDefExt;
    int lCustData, lpfnHook, lpTemplateName;
} OPENFILENAME;

/* The file dialog on a terminal: prints the title, reads one path from standard input and
 * returns it in Windows form; an empty line or the end of input cancels (0). */
int GetOpenFileNameA(OPENFILENAME *ofn)
{
    char line[1024];
    size_t n;
    printf("%s: ", ofn->lpstrTitle ? ofn->lpstrTitle : "Open file");
    fflush(stdout);
    if (!fgets(line, sizeof line, stdin))
        return 0;
    line[strcspn(line, "\r\n")] = 0;
    if (!line[0] || ofn->nMaxFile < 1)
        return 0;
    for (char *c = line; *c; c++)
        if (*c == '/')
            *c = '\\';
    n = strlen(line);
    if (n > (size_t)ofn->nMaxFile - 1)
        n = ofn->nMaxFile - 1;
    memcpy(ofn->lpstrFile, line, n);
    ofn->lpstrFile[n] = 0;
    return 1;
}
