/*
 * Stand-in for SydeMex's key library, zalnelia3fx.dll (the maker's Windows DLL can't be had),
 * built into libzalnelia3fx.so beside SydeMex.exe. It makes real 18-digit keys and a 260-byte
 * identity (keys.c). mfPeekMessage and mfCaptureButton pump the Windows message queue and look
 * for a click on Cancel in the original; Mono gives native code no such queue, so here they
 * pump nothing and report no click (0).
 */
#include "keys.h"

#define IDENTITY_SIZE 260
#define FIGURES 18

typedef struct {
    int nKeyVersion;
    const char *lpszTrunkDLL;
} MF_INITIAL_DATA;

typedef int (*MF_CALLBACK)(int nProgressBar, void *lpParams);

static int key_version;     /* 0 until mfInitialize */

int mfInitialize(const MF_INITIAL_DATA *data)
{
    key_version = data->nKeyVersion;
    return 0;
}

/* -1 gives the table's first entry; otherwise the count at that key length, 0 for none. */
int mfGetCountNumber(int figures)
{
    int i;

    if (figures == -1)
        return keys_table_count(0);
    for (i = 0; i < keys_table_size(); i++)
        if (keys_table_digits(i) == figures)
            return keys_table_count(i);
    return 0;
}

static int report(int done, void *context)
{
    return ((MF_CALLBACK)context)(done, 0);
}

/* Mode 1 makes count keys and the identity; mode 2 hands out the next key. */
int mfGetKeysEx(int seed, int mode, int count, unsigned char *identity, char *key, MF_CALLBACK callback)
{
    if (mode == 2)
        return keys_next(key);
    if (mode != 1 || key_version <= 0)
        return -1;
    if (callback(-count, 0) != 0)
        return KEYS_ABORTED;
    keys_random(identity, IDENTITY_SIZE, (unsigned)seed);
    return keys_make(count, FIGURES, (unsigned)seed, report, (void *)callback);
}

int mfGetFileVersion(const char *path, unsigned *major, unsigned *minor, unsigned *build, unsigned *revision)
{
    return keys_file_version(path, major, minor, build, revision);
}

int mfPeekMessage(void *hWnd) { (void)hWnd; return 0; }

int mfCaptureButton(void *hWndMain, void *hWndButton) { (void)hWndMain; (void)hWndButton; return 0; }
