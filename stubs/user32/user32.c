/* A plain stand-in for the Windows library user32, not a working copy of it: it lets ExCB run
   under Mono, where no user32 exists. It holds only the SendMessage entry points that Defs.vb
   declares, under the plain, A and W names that Mono probes. Each answers 0: Mono's ListView
   draws its own header and has no native header window to send a message to. */
#include <stdint.h>

int SendMessage(intptr_t hWnd, int wMsg, intptr_t wParam, intptr_t lParam) { return 0; }
int SendMessageA(intptr_t hWnd, int wMsg, intptr_t wParam, intptr_t lParam) { return 0; }
int SendMessageW(intptr_t hWnd, int wMsg, intptr_t wParam, intptr_t lParam) { return 0; }
