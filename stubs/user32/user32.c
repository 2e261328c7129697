/*
 * Stand-in for Windows' user32.dll, built by gcc into libuser32.so beside LTCALC2.exe,
 * where Mono looks for "user32". It is a desktop with no windows: each function that
 * GetAuto.vb and acad_Tool.vb declare is here, finds nothing and returns 0.
 */

/* GetAuto: walking windows and reading their text */
int FindWindowExW(int hWndParent, int hWndChildAfter, const void *lpszClass, const void *lpszWindow) { return 0; }
int GetWindowTextW(int hWnd, void *lpString, int nMaxCount) { return 0; }
int GetClassNameW(int hWnd, void *lpClassName, int nMaxCount) { return 0; }
int SendMessageW(int hWnd, int wMsg, int wParam, void *lParam) { return 0; }

/* acad_Tool: sending commands to AutoCAD */
int SendMessageA(int hWnd, int wMsg, int wParam, void *lParam) { return 0; }
int PostMessageA(int hWnd, int wMsg, int wParam, int lParam) { return 0; }
