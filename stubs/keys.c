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

int keys_file_version(const char *path, unsigned *major, unsigned *minor, unsigned *build, unsigned *revision)
{
    FILE *file = fopen(path, "rb");
    unsigned char block[16];
    int found = 0;
    size_t have = 0;
    int c;

    *major = *minor = *build = *revision = 0;
    if (file == NULL)
        return -1;
    /* Slides a 16-byte window over the file: the signature 0xFEEF04BD, the structure version,
       then the file version as two DWORDs (major.minor, build.revision). */
    while ((c = fgetc(file)) != EOF) {
        if (have == sizeof block) {
            memmove(block, block + 1, sizeof block - 1);
            have--;
        }
        block[have++] = (unsigned char)c;
        if (have == sizeof block && block[0] == 0xBD && block[1] == 0x04 && block[2] == 0xEF && block[3] == 0xFE) {
            found = 1;
            break;
        }
    }
    fclose(file);
    if (!found)
        return -1;
    *minor = block[8] | block[9] << 8;
    *major = block[10] | block[11] << 8;
    *revision = block[12] | block[13] << 8;
    *build = block[14] | block[15] << 8;
    return 0;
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
