/* Stand-in for Windows' user32.dll, which is not to be had here: the two calls Sabre makes
   (FlashWindow in frmIM, SetWindowPos in modLM). Built to libuser32.so beside Sabre.exe, which
   Mono loads for Lib "user32.dll". Each call reports success and names itself on standard error. */
#include <stdio.h>

int FlashWindow(int hwnd, int bInvert)
{
    fprintf(stderr, "FlashWindow(%d, %d)\n", hwnd, bInvert);
    return 1;
}

int SetWindowPos(void *hWnd, int hWndInsertAfter, int X, int Y, int cx, int cy, int uFlags)
{
    fprintf(stderr, "SetWindowPos(%p, %d, %d, %d, %d, %d, %d)\n", hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags);
    return 1;
}
