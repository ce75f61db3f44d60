/*
 * Stand-in for the FZ DLL sources (mgc2fz.dll, x86 and x64): the maker's Windows DLLs can't
 * be had. The build compiles this with FZ_BUILD 3532 (x86) or 3564 (x64). It carries what the
 * wizard reads and writes: a version block (VS_FIXEDFILEINFO) and an empty identity slot.
 */
#include "fz.h"
#include "keys.h"

__attribute__((used)) const struct fixed_file_info version_info = VERSION_INFO(5, 1200, FZ_BUILD, 1000);

__attribute__((used)) struct fz_slot identity_slot = { FZ_MARKER };
