/*
 * Stand-in for user32.dll under Mono on Linux: the window calls that mdlControl.FRM_CloseButton and
 * FormEx.BeginUpdate / EndUpdate make (GetSystemMenu, EnableMenuItem, DrawMenuBar,
 * LockWindowUpdate). X11 has no system menu and no update lock, so each call only answers as
 * Windows would for a window that has them, and the code goes on.
 */

/* The window stands for its own system menu; a revert returns no menu, as on Windows. */
int GetSystemMenu(int hWnd, int bRevert)
{
    return bRevert ? 0 : hWnd;
}

/* The previous state of the item: enabled. */
int EnableMenuItem(int hMenu, int idItem, int enable)
{
    return 0;
}

int DrawMenuBar(int hWnd)
{
    return 1;
}

int LockWindowUpdate(int hWndLock)
{
    return 1;
}
