/* Stand-in for Windows' USER32.DLL (built as out/USER32.DLL): X11 has no system menu, so both calls do nothing. */
void *GetSystemMenu(void *window, int revert) { return 0; }
int RemoveMenu(void *menu, int position, int flags) { return 0; }
