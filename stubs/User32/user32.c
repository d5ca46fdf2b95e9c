/* Stand-in for the one Windows user32 call the main program makes, LockWindowUpdate, which stops a
 * window's painting while it is refilled. Mono's Windows Forms paints its own windows under X11 and
 * has no such lock, so the call succeeds (non-zero, as user32 reports success) and locks nothing.
 * Built into libuser32.so beside ARKSP.exe, where Mono looks for "user32". */
long LockWindowUpdate(long hwndLock)
{
    (void)hwndLock;
    return 1;
}
