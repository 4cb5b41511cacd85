/* Stand-in for Windows' user32.dll, the desktop host that Mono lacks: only SystemParametersInfoA.
   For SPI_SETDESKWALLPAPER it keeps what Windows keeps, the wallpaper's path, here in the plain
   text file $HOME/.wallpaper, and answers success. Built as libuser32.so by desktop.sh. */
#include <stdio.h>
#include <stdlib.h>

#define SPI_SETDESKWALLPAPER 20

int SystemParametersInfoA(int uAction, int uParam, const char *lpvParam, int fuWinIni)
{
    char path[4096];
    FILE *file;

    if (uAction != SPI_SETDESKWALLPAPER)
        return 0;
    snprintf(path, sizeof path, "%s/.wallpaper", getenv("HOME"));
    file = fopen(path, "w");
    if (file == NULL)
        return 0;
    fputs(lpvParam, file);
    return fclose(file) == 0;
}
