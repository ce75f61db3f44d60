/*
 * The identity slot of the FZ DLL stand-in (mgc2fz.c), which the wizard's key library
 * stand-in (kmt.c) stamps and moves. The maker's FZ DLL can't be had; this is the stand-ins'
 * own layout.
 */
#ifndef FZ_H
#define FZ_H

#define FZ_MARKER "FZ-IDENTITY-SLOT"

struct fz_identity {
    unsigned int state;         /* 0: initial state; 1: holds an identity */
    char manufacture[32];
    char productName[32];
    int hardware;
    unsigned int figures;
    unsigned int magicCode;
    char productKey[20];
};

struct fz_slot {
    char marker[sizeof FZ_MARKER];
    struct fz_identity identity;
};

#endif
