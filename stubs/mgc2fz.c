/*
 * Stand-in for the FZ DLL sources (mgc2fz.dll, x86 and x64): the maker's Windows DLLs can't
 * be had. The build compiles this with FZ_BUILD 3532 (x86) or 3564 (x64). It carries what the
 * wizard reads and writes: a version block (VS_FIXEDFILEINFO) and an empty identity slot.
 */
#include "fz.h"

struct fixed_file_info {
    unsigned int signature, strucVersion, fileVersionMS, fileVersionLS, productVersionMS,
                 productVersionLS, flagsMask, flags, os, type, subtype, dateMS, dateLS;
};

__attribute__((used)) const struct fixed_file_info version_info = {
    0xFEEF04BD, 0x00010000, 5 << 16 | 1200, FZ_BUILD << 16 | 1000, 5 << 16 | 1200, FZ_BUILD << 16 | 1000,
    0x3F, 0, 0x40004, 2, 0, 0, 0
};

__attribute__((used)) struct fz_slot identity_slot = { FZ_MARKER };
