/* Stand-in for Windows' winmm.dll MIDI output, as MiniPiano's winMM module (Minipiano.vb)
 * calls it. Mono loads it for "winmm.dll" as libwinmm.so beside the exe:
 *   gcc -shared -fPIC -o libwinmm.so winmm.c
 * It offers one output device (0, plus the mapper -1). Each short message sent to the open
 * device is appended, as hex bytes in wire order ("90 3C 64"), one line a message, to the file
 * named by the environment variable WINMM_LOG when it is set. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MMSYSERR_BADDEVICEID 2
#define MMSYSERR_ALLOCATED 4
#define MMSYSERR_INVALHANDLE 5
#define MIDI_HANDLE 1

/* The structure as winMM declares it: Short, Short, Integer, 60 chars (ANSI). */
typedef struct { short wMid; short wPid; int version; char name[60]; } midioutcaps;

static int isOpen = 0;

int midiOutGetNumDevs(void) { return 1; }

int midiOutGetDevCapsA(int uDeviceID, midioutcaps *caps, int wSize)
{
    if (uDeviceID < -1 || uDeviceID > 0) return MMSYSERR_BADDEVICEID;
    memset(caps, 0, sizeof(*caps));
    caps->wMid = 1;
    strcpy(caps->name, uDeviceID == -1 ? "MIDI Mapper" : "Stand-in MIDI Out");
    return 0;
}

int midiOutOpen(int *lphMidiOut, int uDeviceID, int dwCallback, int dwInstance, int dwFlags)
{
    if (uDeviceID < -1 || uDeviceID > 0) return MMSYSERR_BADDEVICEID;
    if (isOpen) return MMSYSERR_ALLOCATED;
    isOpen = 1;
    *lphMidiOut = MIDI_HANDLE;
    return 0;
}

int midiOutClose(int hMidiOut)
{
    if (!isOpen || hMidiOut != MIDI_HANDLE) return MMSYSERR_INVALHANDLE;
    isOpen = 0;
    return 0;
}

int midiOutShortMsg(int hMidiOut, int dwMsg)
{
    if (!isOpen || hMidiOut != MIDI_HANDLE) return MMSYSERR_INVALHANDLE;
    const char *path = getenv("WINMM_LOG");
    if (path == NULL || *path == 0) return 0;
    FILE *f = fopen(path, "a");
    if (f == NULL) return 0;
    int status = dwMsg & 0xFF, type = status & 0xF0;
    /* Program change and channel pressure carry one data byte, the others two. */
    if (type == 0xC0 || type == 0xD0)
        fprintf(f, "%02X %02X\n", status, (dwMsg >> 8) & 0xFF);
    else
        fprintf(f, "%02X %02X %02X\n", status, (dwMsg >> 8) & 0xFF, (dwMsg >> 16) & 0xFF);
    fclose(f);
    return 0;
}
