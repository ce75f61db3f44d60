/*
 * Stand-in for the wizard's key library, Sydemex.dll (the maker's Windows DLL can't be had),
 * built under that name beside Sydemex.exe, with a version block of its own. It makes real
 * keys of its own kind (keys.c) and stamps and moves identities in the FZ DLL stand-in's
 * identity slot (fz.h).
 * kmtPeekMessage and kmtCaptureButton pump the Windows message queue and look for a click on
 * Abort in the original; Mono gives native code no such queue, so here they pump nothing and
 * report no click (0).
 */
#include "fz.h"
#include "keys.h"

#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define ID_SIZE 192

typedef struct {
    void *HandleMain;
    void *HandleButton;
} ProgressParams;

typedef int (*PROGRESS)(int nCount, ProgressParams *lpParams);

struct progress_context {
    PROGRESS callback;
    ProgressParams *params;
    int count;
    int percent;
};

struct fz_file {
    unsigned char *data;
    long size;
    struct fz_slot *slot;
    int has_version;
    unsigned version[4];
};

static int entry;

__attribute__((used)) const struct fixed_file_info version_info = VERSION_INFO(3, 0, 1000, 1);

int kmtGetFileVersion(const char *path, unsigned *major, unsigned *minor, unsigned *build, unsigned *revision)
{
    return keys_file_version(path, major, minor, build, revision);
}

int kmtGetVersionOfKey(void) { return KEY_VERSION; }

int kmtGetFormatOfTime(void) { return 0; }

/* -1 goes to the table's first entry, 1 to the next; each returns that entry's count. */
int kmtGetCountNumber(int step)
{
    entry = step < 0 ? 0 : entry + step;
    if (entry >= keys_table_size())
        entry = keys_table_size() - 1;
    return keys_table_count(entry);
}

static int report(int done, void *context)
{
    struct progress_context *progress = context;
    int percent = 100 * done / progress->count;

    if (percent == progress->percent)
        return 0;
    progress->percent = percent;
    return progress->callback(percent, progress->params);
}

int kmtGenerateKeys(int count, unsigned char *id, PROGRESS callback, ProgressParams *params)
{
    struct progress_context progress = { callback, params, count, 0 };
    int i;

    for (i = 0; i < keys_table_size() && keys_table_count(i) != count; i++)
        ;
    if (i == keys_table_size())
        return -1;
    keys_random(id, ID_SIZE, 0);
    if (callback(0, params) != 0)
        return KEYS_ABORTED;
    return keys_make(count, keys_table_digits(i), 0, report, &progress);
}

int kmtGetKey(char *key) { return keys_next(key); }

int kmtPeekMessage(void *hWnd) { (void)hWnd; return 0; }

int kmtCaptureButton(void *hWndMain, void *hWndButton) { (void)hWndMain; (void)hWndButton; return 0; }

int kmtMakeDirectory(const char *path)
{
    char *copy = strdup(path);
    char *p;
    int rc = 0;

    if (copy == NULL)
        return -1;
    for (p = copy + 1; ; p++) {
        if (*p == '/' || *p == '\0') {
            char end = *p;
            *p = '\0';
            if (mkdir(copy, 0777) != 0 && errno != EEXIST)
                rc = -1;
            *p = end;
            if (end == '\0')
                break;
        }
    }
    free(copy);
    return rc;
}

/* Reads a whole file and finds its version and identity slot; 0, or -1 when it can't be read. */
static int fz_read(const char *path, struct fz_file *file)
{
    long i;

    file->slot = NULL;
    file->data = keys_read_file(path, &file->size);
    if (file->data == NULL)
        return -1;
    file->has_version = keys_version(file->data, file->size, file->version) == 0;
    for (i = 0; i + (long)sizeof(struct fz_slot) <= file->size; i++) {
        if (memcmp(file->data + i, FZ_MARKER, sizeof FZ_MARKER) == 0) {
            file->slot = (struct fz_slot *)(file->data + i);
            break;
        }
    }
    return 0;
}

static int fz_write(const char *path, struct fz_file *file)
{
    FILE *stream = fopen(path, "r+b");
    int rc = 0;

    if (stream == NULL || fwrite(file->data, 1, file->size, stream) != (size_t)file->size)
        rc = -1;
    if (stream != NULL && fclose(stream) != 0)
        rc = -1;
    free(file->data);
    return rc;
}

static unsigned fnv1a(unsigned hash, const void *data, size_t size)
{
    const unsigned char *p = data;

    while (size--)
        hash = (hash ^ *p++) * 16777619u;
    return hash;
}

int kmtPutIdentity(const char *path, const char *manufacture, const char *productName, int hardware, unsigned figures, unsigned *magicCode)
{
    struct fz_file file;
    struct fz_identity *identity;

    if (fz_read(path, &file) != 0)
        return -4002;
    if (file.slot == NULL) {
        free(file.data);
        return -4001;
    }
    identity = &file.slot->identity;
    if (identity->state != 0) {
        free(file.data);
        return -3000;
    }
    memset(identity, 0, sizeof *identity);
    identity->state = 1;
    strncpy(identity->manufacture, manufacture, sizeof identity->manufacture - 1);
    strncpy(identity->productName, productName, sizeof identity->productName - 1);
    identity->hardware = hardware;
    identity->figures = figures;
    /* The magic code comes from the identity and the file's build, so x86 and x64 differ. */
    identity->magicCode = fnv1a(fnv1a(2166136261u, identity, sizeof *identity), &file.version[2], sizeof file.version[2]);
    if (identity->magicCode == 0)
        identity->magicCode = 1;
    *magicCode = identity->magicCode;
    return fz_write(path, &file) == 0 ? 0 : -4002;
}

int kmtMoveIdentity(const char *source, const char *destination, unsigned magicCode, const char *manufacture, const char *productName, const char *productKey)
{
    struct fz_file from, to;
    size_t i, length = strlen(productKey);
    int rc = 0;

    if (fz_read(source, &from) != 0)
        return -3105;
    if (fz_read(destination, &to) != 0) {
        free(from.data);
        return -3105;
    }
    if (!from.has_version || from.slot == NULL)
        rc = -3100;
    else if (from.slot->identity.state == 0)
        rc = 4000;
    else if (!to.has_version || memcmp(from.version, to.version, sizeof from.version) != 0 || to.slot == NULL)
        rc = -3101;
    else if (to.slot->identity.state != 0)
        rc = -3000;
    else if (strcmp(from.slot->identity.manufacture, manufacture) != 0)
        rc = -3102;
    else if (strcmp(from.slot->identity.productName, productName) != 0)
        rc = -3103;
    else {
        if (length != from.slot->identity.figures)
            rc = -3104;
        for (i = 0; i < length; i++)
            if (productKey[i] < '0' || productKey[i] > '9')
                rc = -3104;
    }
    if (rc != 0) {
        free(from.data);
        free(to.data);
        return rc;
    }
    to.slot->identity = from.slot->identity;
    free(from.data);
    to.slot->identity.magicCode = magicCode;
    strncpy(to.slot->identity.productKey, productKey, sizeof to.slot->identity.productKey - 1);
    return fz_write(destination, &to) == 0 ? 0 : -3105;
}

/* Deletes the file, and its folder when that is left empty. */
int kmtDeleteFileAndDirectory(const char *path)
{
    char *folder = strdup(path);
    char *slash = folder != NULL ? strrchr(folder, '/') : NULL;
    int rc = unlink(path);

    if (slash != NULL && slash != folder) {
        *slash = '\0';
        rmdir(folder);
    }
    free(folder);
    return rc;
}
