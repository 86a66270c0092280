/* Stand-in for Encode.DLL, which is not here: the three calls that Encode.vb declares. Encode adds
   to each of the datLen bytes a key byte (taken in turn from the keyLen bytes of keyBuf) and a
   byte worked out from its position and the two numbers given to tmptmp; Decode takes the same
   away. Built as Encode.DLL beside LTVStart.exe. */

static int seed1, seed2;

void tmptmp(int datLen, int keyLen)
{
    seed1 = datLen;
    seed2 = keyLen;
}

static unsigned char pad(int i, const unsigned char *keyBuf, int keyLen)
{
    return (unsigned char)((keyLen > 0 ? keyBuf[i % keyLen] : 0) + (unsigned)seed1 * i + seed2);
}

void Encode(unsigned char *datBuf, int datLen, const unsigned char *keyBuf, int keyLen)
{
    int i;
    for (i = 0; i < datLen; i++) datBuf[i] += pad(i, keyBuf, keyLen);
}

void Decode(unsigned char *datBuf, int datLen, const unsigned char *keyBuf, int keyLen)
{
    int i;
    for (i = 0; i < datLen; i++) datBuf[i] -= pad(i, keyBuf, keyLen);
}
