/* A stand-in for the HTML Help viewer (HHCtrl.ocx, export #14 HtmlHelpA) and the user32 IsWindow /
   SendMessageA calls that HelpLib makes. Each call appends one line to the file named by HHCTRL_LOG
   (default hhctrl.log in the current folder); display commands hand out window handles that stay
   valid until they get WM_CLOSE. */
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

typedef struct { int cbStruct, fUniCodeStrings; const char *pszSearchQuery; int iProximity, fStemmedSearch, fTitleOnly, fExecute; const char *pszWindow; } HH_FTS_QUERY;

#define MAX_WINDOWS 256
static int open_windows[MAX_WINDOWS];
static int next_window = 0x1000;
static unsigned int next_cookie = 0;

static void log_line(const char *fmt, ...) {
  const char *name = getenv("HHCTRL_LOG");
  FILE *f = fopen(name && *name ? name : "hhctrl.log", "a");
  if (!f) return;
  va_list ap;
  va_start(ap, fmt);
  vfprintf(f, fmt, ap);
  va_end(ap);
  fputc('\n', f);
  fclose(f);
}

static int open_window(void) {
  for (int i = 0; i < MAX_WINDOWS; i++)
    if (!open_windows[i]) return open_windows[i] = next_window++;
  return 0;
}

static const char *str(const char *s) { return s ? s : ""; }

int HtmlHelpA(int hwndCaller, const char *pszFile, int uCommand, intptr_t dwData) {
  switch (uCommand) {
  case 0x0: /* HH_DISPLAY_TOPIC */
  case 0x2: /* HH_DISPLAY_INDEX */
    log_line("%s caller=%d file=%s topic=%s", uCommand ? "INDEX" : "TOPIC", hwndCaller, str(pszFile), str((const char *)dwData));
    return open_window();
  case 0x1: /* HH_DISPLAY_TOC */
    log_line("TOC caller=%d file=%s", hwndCaller, str(pszFile));
    return open_window();
  case 0x3: { /* HH_DISPLAY_SEARCH */
    const HH_FTS_QUERY *q = (const HH_FTS_QUERY *)dwData;
    if (!q) return 0;
    log_line("SEARCH caller=%d file=%s query=%s execute=%d", hwndCaller, str(pszFile), str(q->pszSearchQuery), q->fExecute);
    return open_window();
  }
  case 0xF: /* HH_HELP_CONTEXT */
    log_line("CONTEXT caller=%d file=%s id=%d", hwndCaller, str(pszFile), (int)dwData);
    return open_window();
  case 0x1C: /* HH_INITIALIZE: the cookie goes to the DWORD dwData points at */
    if (!dwData) return 0;
    *(unsigned int *)dwData = ++next_cookie;
    log_line("INITIALIZE cookie=%u", next_cookie);
    return 1;
  case 0x1D: /* HH_UNINITIALIZE */
    log_line("UNINITIALIZE cookie=%u", (unsigned int)dwData);
    return 1;
  default:
    log_line("COMMAND %d caller=%d file=%s", uCommand, hwndCaller, str(pszFile));
    return 0;
  }
}

int IsWindow(int hwnd) {
  for (int i = 0; i < MAX_WINDOWS; i++)
    if (hwnd && open_windows[i] == hwnd) return 1;
  return 0;
}

int SendMessageA(int hwnd, int wMsg, int wParam, int *lParam) {
  for (int i = 0; i < MAX_WINDOWS; i++)
    if (hwnd && open_windows[i] == hwnd) {
      if (wMsg == 0x10) { /* WM_CLOSE */
        open_windows[i] = 0;
        log_line("CLOSE window=%d", hwnd);
      }
      return 0;
    }
  return 0;
}
