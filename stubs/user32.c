/* Stand-in for the Windows user32 calls that frmERR makes (LoadIconA, GetSystemMenu, RemoveMenu),
   which have no library on Linux: plain answers, so that the dialog opens under Mono. No icon is
   loaded and no menu is changed. Mapped to "user32" by InfraStructure.dll.config. */
int LoadIconA(int hInstance, int lpIconName) { return 0; }
int GetSystemMenu(int hWnd, int bRevert) { return 0; }
int RemoveMenu(int hMenu, int nPosition, int wFlags) { return 0; }
