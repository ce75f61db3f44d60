/*
 * Stand-in code shared by the two key library stand-ins: see keys.h.
 */
#include "keys.h"

#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

static const int table_digits[] = { 10, 14, 16, 18 };
static const int table_count[] = { 100, 200, 500, 1000 };

static char (*keys)[20];
static int keys_made, keys_read;
static uint64_t state;

int keys_table_size(void) { return (int)(sizeof table_digits / sizeof table_digits[0]); }
int keys_table_digits(int entry) { return table_digits[entry]; }
int keys_table_count(int entry) { return table_count[entry]; }

unsigned char *keys_read_file(const char *path, long *size)
{
    FILE *stream = fopen(path, "rb");
    unsigned char *data;

    if (stream == NULL)
        return NULL;
    fseek(stream, 0, SEEK_END);
    *size = ftell(stream);
    rewind(stream);
    data = malloc(*size > 0 ? *size : 1);
    if (data != NULL && fread(data, 1, *size, stream) != (size_t)*size) {
        free(data);
        data = NULL;
    }
    fclose(stream);
    return data;
}

static unsigned int read_dword(const unsigned char *data)
{
    return data[0] | data[1] << 8 | (unsigned int)data[2] << 16 | (unsigned int)data[3] << 24;
}

int keys_version(const unsigned char *data, long size, unsigned version[4])
{
    long i;

    version[0] = version[1] = version[2] = version[3] = 0;
    /* The signature, the structure version, then the file version as two DWORDs
       (major.minor, build.revision). The two are compared one at a time, so that this code
       holds no copy of the pair that it could find in its own library. */
    for (i = 0; i + 16 <= size; i++) {
        if (read_dword(data + i) == VERSION_SIGNATURE && read_dword(data + i + 4) == VERSION_STRUCTURE) {
            version[1] = data[i + 8] | data[i + 9] << 8;
            version[0] = data[i + 10] | data[i + 11] << 8;
            version[3] = data[i + 12] | data[i + 13] << 8;
            version[2] = data[i + 14] | data[i + 15] << 8;
            return 0;
        }
    }
    return -1;
}

int keys_file_version(const char *path, unsigned *major, unsigned *minor, unsigned *build, unsigned *revision)
{
    long size = 0;
    unsigned char *data = keys_read_file(path, &size);
    unsigned version[4];
    int rc = keys_version(data, data != NULL ? size : 0, version);

    free(data);
    *major = version[0];
    *minor = version[1];
    *build = version[2];
    *revision = version[3];
    return rc;
}

static uint64_t next_random(void)
{
    /* xorshift64* */
    state ^= state >> 12;
    state ^= state << 25;
    state ^= state >> 27;
    return state * 2685821657736338717ULL;
}

static void new_seed(unsigned seed)
{
    FILE *urandom = fopen("/dev/urandom", "rb");
    uint64_t fresh = 0;

    if (urandom == NULL || fread(&fresh, sizeof fresh, 1, urandom) != 1)
        fresh = (uint64_t)time(NULL) << 20 ^ (uint64_t)getpid() ^ (uint64_t)clock();
    if (urandom != NULL)
        fclose(urandom);
    state = fresh ^ (uint64_t)seed << 32 ^ seed;
    if (state == 0)
        state = 0x9E3779B97F4A7C15ULL;
}

void keys_random(unsigned char *buf, size_t size, unsigned seed)
{
    size_t i;

    new_seed(seed);
    for (i = 0; i < size; i++)
        buf[i] = (unsigned char)(next_random() >> 56);
}

int keys_make(int count, int digits, unsigned seed, int (*progress)(int done, void *context), void *context)
{
    int i, j, d;

    free(keys);
    keys = calloc(count > 0 ? count : 1, sizeof *keys);
    keys_made = keys_read = 0;
    if (keys == NULL)
        return -1;
    new_seed(seed);
    for (i = 0; i < count; i++) {
        do {
            for (d = 0; d < digits; d++)
                keys[i][d] = (char)('0' + next_random() % 10);
            keys[i][digits] = '\0';
            for (j = 0; j < i && strcmp(keys[j], keys[i]) != 0; j++)
                ;
        } while (j < i);
        keys_made = i + 1;
        if (progress != NULL && progress(i + 1, context) != 0) {
            keys_made = 0;
            return KEYS_ABORTED;
        }
    }
    return 0;
}

int keys_next(char *key)
{
    if (keys_read >= keys_made) {
        key[0] = '\0';
        return KEYS_LAST;
    }
    strcpy(key, keys[keys_read++]);
    return keys_read == keys_made ? KEYS_LAST : 0;
}
