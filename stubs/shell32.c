/*
 * shell32 stand-in for Linux/Mono: ExSecViewer's instant-value print dialog (DlgInstValue) calls
 * SHInvokePrinterCommand to open the printer's document-defaults dialog. Linux has no such
 * dialog, so this opens nothing and returns 0 (FALSE, failure). DlgInstValue ignores the result
 * and then re-reads the printer's orientation, paper and page count, so the button does no harm.
 * Built as libshell32.dll.so beside ExSecViewer.exe (Mono's name for "shell32.dll").
 */
int SHInvokePrinterCommand(void *hwnd, int uAction, const char *lpBuf1, const char *lpBuf2, int fModal)
{
    (void)hwnd; (void)uAction; (void)lpBuf1; (void)lpBuf2; (void)fModal;
    return 0;
}
