/*
 * Stand-in for the pocket device's system library coredll.dll, which can't be had here.
 * It holds only the three exports that FileIcons declares, and gives no icons: the picker
 * lists its folders and files without pictures. Built as libcoredll.so, the name under which
 * Mono finds coredll.dll.
 */
#include <string.h>

/* Leaves the SHFILEINFO zeroed (no icon, index 0) and hands back no system image list. */
int SHGetFileInfo(const char *path, int attributes, void *info, int infoSize, int flags)
{
    memset(info, 0, infoSize);
    return 0;
}

int DestroyIcon(void *icon)
{
    return 1;
}

int SendMessage(void *window, int message, int wParam, int lParam)
{
    return 0;
}
