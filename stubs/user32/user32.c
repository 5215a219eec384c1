/* Stand-in for the two user32 keyboard calls that SymeMex declares; Linux has no user32 and the
   keyboard is a device. It keeps a toggle state per key: each key-down event flips it, and
   GetKeyState answers 1 while the key is toggled on, 0 while it is off, as for a lock key that is
   not held down. */
#define KEYEVENTF_KEYUP 0x2

static unsigned char activada[256];

void keybd_event(unsigned char bVk, unsigned char bScan, unsigned int dwFlags, unsigned long dwExtraInfo)
{
    if (!(dwFlags & KEYEVENTF_KEYUP))
        activada[bVk] = !activada[bVk];
}

short GetKeyState(int nVirtKey)
{
    return activada[nVirtKey & 0xFF];
}
