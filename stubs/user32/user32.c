/* Stand-in for Windows' user32.dll, built as libuser32.so by stubs/desktop.sh: only the six functions
 * that Tools declares. Its desktop is the folder named by USER32_DESKTOP, read on every call:
 * - windows: one window a line, HANDLE<TAB>PARENT<TAB>CLASS<TAB>TEXT, PARENT 0 for a top-level window;
 * - winamp: the state of a running WinAMP, written by stubs/winamp/winamp.sh, a line of numbers
 *   (status position current volume balance eq-index eq0 .. eq10) and then one playlist file a line.
 *   While it exists, a top-level window of class "Winamp v1.x" stands on the desktop and answers
 *   WinAMP's messages; each message sent to it is appended to the file messages as "MSG WPARAM LPARAM". */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define WINAMP_HWND 0x5A0001
#define WM_GETTEXT 0x0D
#define WM_COMMAND 0x111
#define WM_USER 0x400
#define MAX_WINDOWS 256
#define MAX_FILES 256
#define EQ_COUNT 11 /* bands 0 to 9, then the preamp */

typedef struct { long handle, parent; char cls[256], text[256]; } window_t;

typedef struct {
    int status, position, current, volume, balance, eq_index, eq[EQ_COUNT], count;
    char files[MAX_FILES][1024];
} winamp_t;

static const char *desktop_path(const char *name)
{
    static char path[4096];
    const char *dir = getenv("USER32_DESKTOP");
    snprintf(path, sizeof path, "%s/%s", dir ? dir : ".", name);
    return path;
}

static int load_winamp(winamp_t *s)
{
    FILE *f = fopen(desktop_path("winamp"), "r");
    char line[1024];
    int i;
    if (!f) return 0;
    memset(s, 0, sizeof *s);
    if (fscanf(f, "%d %d %d %d %d %d", &s->status, &s->position, &s->current, &s->volume, &s->balance, &s->eq_index) != 6) {
        fclose(f);
        return 0;
    }
    for (i = 0; i < EQ_COUNT; i++) fscanf(f, "%d", &s->eq[i]);
    fgets(line, sizeof line, f); /* the rest of the numbers' line */
    while (s->count < MAX_FILES && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (*line) strcpy(s->files[s->count++], line);
    }
    fclose(f);
    return 1;
}

static void save_winamp(const winamp_t *s)
{
    FILE *f = fopen(desktop_path("winamp"), "w");
    int i;
    if (!f) return;
    fprintf(f, "%d %d %d %d %d %d", s->status, s->position, s->current, s->volume, s->balance, s->eq_index);
    for (i = 0; i < EQ_COUNT; i++) fprintf(f, " %d", s->eq[i]);
    fputc('\n', f);
    for (i = 0; i < s->count; i++) fprintf(f, "%s\n", s->files[i]);
    fclose(f);
}

/* WinAMP's title: the current file's name without folder and extension, then " - Winamp". */
static void winamp_title(const winamp_t *s, char *title, size_t size)
{
    const char *name, *slash, *dot;
    if (s->count == 0) {
        snprintf(title, size, "Winamp 5.66");
        return;
    }
    name = s->files[s->current];
    slash = strrchr(name, '/');
    if (strrchr(name, '\\') > slash) slash = strrchr(name, '\\');
    if (slash) name = slash + 1;
    dot = strrchr(name, '.');
    snprintf(title, size, "%.*s - Winamp", (int)(dot ? dot - name : (long)strlen(name)), name);
}

/* The windows of the desktop, WinAMP's among them while it runs; the caller frees the list. */
static window_t *load_windows(int *count)
{
    window_t *w = calloc(MAX_WINDOWS, sizeof *w);
    FILE *f = fopen(desktop_path("windows"), "r");
    static winamp_t s;
    char line[1024], *field[4];
    int n = 0, i;
    while (f && n < MAX_WINDOWS - 1 && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        field[0] = line;
        for (i = 1; i < 4; i++) {
            field[i] = field[i - 1] ? strchr(field[i - 1], '\t') : NULL;
            if (field[i]) *field[i]++ = 0;
        }
        if (!field[2]) continue;
        w[n].handle = atol(field[0]);
        w[n].parent = atol(field[1]);
        snprintf(w[n].cls, sizeof w[n].cls, "%s", field[2]);
        snprintf(w[n].text, sizeof w[n].text, "%s", field[3] ? field[3] : "");
        n++;
    }
    if (f) fclose(f);
    if (load_winamp(&s)) {
        w[n].handle = WINAMP_HWND;
        strcpy(w[n].cls, "Winamp v1.x");
        winamp_title(&s, w[n].text, sizeof w[n].text);
        n++;
    }
    *count = n;
    return w;
}

/* Copies text into a buffer of size bytes, cut to fit and NUL-ended; returns the count copied. */
static long copy_text(const char *text, char *buffer, long size)
{
    long n = (long)strlen(text);
    if (size <= 0) return 0;
    if (n > size - 1) n = size - 1;
    memcpy(buffer, text, n);
    buffer[n] = 0;
    return n;
}

/* Copies the text (or, with cls set, the class) of window handle into buffer; -1 when there is none. */
static long window_string(long handle, int cls, char *buffer, long size)
{
    int n, i;
    long result = -1;
    window_t *w = load_windows(&n);
    for (i = 0; i < n; i++)
        if (w[i].handle == handle) {
            result = copy_text(cls ? w[i].cls : w[i].text, buffer, size);
            break;
        }
    if (result < 0) copy_text("", buffer, size);
    free(w);
    return result;
}

intptr_t FindWindowA(const char *cls, const char *title)
{
    int n, i;
    intptr_t found = 0;
    window_t *w = load_windows(&n);
    for (i = 0; i < n && !found; i++)
        if (w[i].parent == 0 && (!cls || !strcmp(cls, w[i].cls)) && (!title || !strcmp(title, w[i].text)))
            found = w[i].handle;
    free(w);
    return found;
}

int GetWindowTextA(int hwnd, char *buffer, int size)
{
    long n = window_string(hwnd, 0, buffer, size);
    return n < 0 ? 0 : (int)n;
}

int GetClassNameA(void *hwnd, char *buffer, int size)
{
    long n = window_string((long)(intptr_t)hwnd, 1, buffer, (long)size);
    return n < 0 ? 0 : (int)n;
}

/* Only WM_GETTEXT is answered; nonzero means the window was there. lpdwResult is not written. */
intptr_t SendMessageTimeoutA(void *hwnd, unsigned msg, uintptr_t wParam, char *lParam, unsigned flags, unsigned timeout, uintptr_t *lpdwResult)
{
    if (msg != WM_GETTEXT) return 0;
    return window_string((long)(intptr_t)hwnd, 0, lParam, (long)wParam) >= 0;
}

static int enum_children(window_t *w, int n, long parent, int (*callback)(void *, void *), void *lParam)
{
    int i;
    for (i = 0; i < n; i++)
        if (w[i].parent == parent && w[i].handle != parent)
            if (!callback((void *)(intptr_t)w[i].handle, lParam) || !enum_children(w, n, w[i].handle, callback, lParam))
                return 0;
    return 1;
}

int EnumChildWindows(void *parent, int (*callback)(void *, void *), void *lParam)
{
    int n;
    window_t *w = load_windows(&n);
    enum_children(w, n, (long)(intptr_t)parent, callback, lParam);
    free(w);
    return 1;
}

/* Length in seconds of the current file, from its size at 128 kbit/s; -1 without one. */
static int track_length(const winamp_t *s)
{
    struct stat st;
    if (s->count == 0 || stat(s->files[s->current], &st) != 0) return -1;
    return (int)(st.st_size / 16000);
}

static int winamp_request(winamp_t *s, int wParam, int id)
{
    switch (id) {
    case 0: return 0x5066; /* version 5.66 */
    case 101: s->count = s->current = s->status = s->position = 0; return 0;
    case 104: return s->status;
    case 105: return wParam == 1 ? track_length(s) : s->position;
    case 106:
        if (s->status == 0) return -1;
        s->position = wParam;
        return 0;
    case 122: s->volume = wParam; return 0;
    case 123: s->balance = wParam; return 0;
    case 127:
        if (wParam < 0 || wParam >= EQ_COUNT) return 0;
        s->eq_index = wParam;
        return s->eq[wParam];
    case 128: s->eq[s->eq_index] = wParam; return 0;
    }
    return 0;
}

static void winamp_command(winamp_t *s, int id)
{
    switch (id) {
    case 40045: if (s->count > 0) s->status = 1; break;                         /* play */
    case 40046: if (s->status) s->status = s->status == 1 ? 3 : 1; break;       /* pause */
    case 40047: s->status = s->position = 0; break;                             /* stop */
    case 40048: if (s->current < s->count - 1) s->current++; s->position = 0; break; /* next */
    case 40044: if (s->current > 0) s->current--; s->position = 0; break;       /* previous */
    }
}

int SendMessageA(int hwnd, int msg, int wParam, int lParam)
{
    static winamp_t s;
    FILE *log;
    int result = 0;
    if (hwnd != WINAMP_HWND || !load_winamp(&s)) return 0;
    if ((log = fopen(desktop_path("messages"), "a"))) {
        fprintf(log, "%d %d %d\n", msg, wParam, lParam);
        fclose(log);
    }
    if (msg == WM_COMMAND && wParam == 40001) { /* close: WinAMP exits */
        remove(desktop_path("winamp"));
        return 0;
    }
    if (msg == WM_USER) result = winamp_request(&s, wParam, lParam);
    else if (msg == WM_COMMAND) winamp_command(&s, wParam);
    save_winamp(&s);
    return result;
}
