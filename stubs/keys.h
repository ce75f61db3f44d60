/*
 * Stand-in code shared by the two key library stand-ins (Sydemex.dll for the wizard,
 * libzalnelia3fx.so for SydeMex). The maker's Windows DLLs can't be had; these make real
 * product keys of their own kind, read real file versions and keep the keys of the last run.
 */
#ifndef KEYS_H
#define KEYS_H

#include <stddef.h>

#define KEY_VERSION 30          /* shown as 3.0 */
#define KEYS_LAST 1000          /* returned together with the last key */
#define KEYS_ABORTED 1002       /* the progress callback asked to stop */

/* A version block (VS_FIXEDFILEINFO), which the FZ DLL stand-in (mgc2fz.c) carries too: the
   signature, then the structure version. */
#define VERSION_SIGNATURE 0xFEEF04BDu
#define VERSION_STRUCTURE 0x00010000u

struct fixed_file_info {
    unsigned int signature, strucVersion, fileVersionMS, fileVersionLS, productVersionMS,
                 productVersionLS, flagsMask, flags, os, type, subtype, dateMS, dateLS;
};

/* The version block of a DLL stand-in of the given version. */
#define VERSION_INFO(major, minor, build, revision) { \
    VERSION_SIGNATURE, VERSION_STRUCTURE, (major) << 16 | (minor), (build) << 16 | (revision), \
    (major) << 16 | (minor), (build) << 16 | (revision), 0x3F, 0, 0x40004, 2, 0, 0, 0 }

/* Reads a whole file; the data (to free), or NULL when it can't be read. */
unsigned char *keys_read_file(const char *path, long *size);

/* Finds the version (major, minor, build, revision) in a VS_FIXEDFILEINFO block of the data;
   0, or -1 with the parts left 0. */
int keys_version(const unsigned char *data, long size, unsigned version[4]);

/* Reads the version from the VS_FIXEDFILEINFO block of a file; 0, or -1 with the parts left 0. */
int keys_file_version(const char *path, unsigned *major, unsigned *minor, unsigned *build, unsigned *revision);

/* The table of key lengths and how many keys a run makes at each. */
int keys_table_size(void);
int keys_table_digits(int entry);
int keys_table_count(int entry);

/* Fills buf with random bytes from a new seed, the given one mixed in. */
void keys_random(unsigned char *buf, size_t size, unsigned seed);

/* Makes count distinct keys of the given digits. progress(done, context) is called after each
   key; a non-zero return stops the run with KEYS_ABORTED. Returns 0 when done. */
int keys_make(int count, int digits, unsigned seed, int (*progress)(int done, void *context), void *context);

/* Copies the next key of the last run into key; 0, or KEYS_LAST together with the last key. */
int keys_next(char *key);

#endif
