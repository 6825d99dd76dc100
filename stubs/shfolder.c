/* Stand-in for Windows' shfolder.dll: SHGetFolderPathA, as the Declare in src/routines.vb calls it.
   Folder id 0x1C (CSIDL_LOCAL_APPDATA) is answered with $XDG_DATA_HOME, else $HOME/.local/share;
   any other id gets the invalid-folder code. */
#include <stdio.h>
#include <stdlib.h>

int SHGetFolderPathA(int hwnd, int folder, int token, int flags, char *path)
{
    const char *xdg = getenv("XDG_DATA_HOME");
    const char *home = getenv("HOME");

    if (folder != 0x1C)
        return -2147024809;
    if (xdg && *xdg)
        snprintf(path, 260, "%s", xdg);
    else
        snprintf(path, 260, "%s/.local/share", home ? home : "");
    return 0;
}
