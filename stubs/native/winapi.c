/* Stand-in for the Windows DLLs the program imports (kernel32, user32, gdi32, uxtheme), mapped to
 * libwinapi.so by <dllmap> in App.exe.config. Only the imported entries are here.
 * kernel32 Get/WritePrivateProfileStringA read and write real INI files (PrivateProfile).
 * The window and drawing calls have no Win32 windows to act on under Mono: they do nothing and
 * answer "none" (NULL handles, position 0, key up). DeleteObject frees the bitmap handle made by
 * Bitmap.GetHbitmap, which under Mono is a GDI+ image. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <dlfcn.h>

/* ---- kernel32: INI files ---- */
typedef struct { char **v; int n; } Lines;

static void load(const char *path, Lines *l) {
    l->v = NULL; l->n = 0;
    FILE *f = fopen(path, "rb"); if (!f) return;
    char buf[4096];
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        l->v = realloc(l->v, (l->n + 1) * sizeof *l->v); l->v[l->n++] = strdup(buf);
    }
    fclose(f);
}

static void release(Lines *l) { for (int i = 0; i < l->n; i++) free(l->v[i]); free(l->v); }

/* Copies s without surrounding blanks into out (size n) and returns it. */
static char *trim(const char *s, size_t len, char *out, size_t n) {
    while (len && isspace((unsigned char)*s)) s++, len--;
    while (len && isspace((unsigned char)s[len - 1])) len--;
    if (len >= n) len = n - 1;
    memcpy(out, s, len); out[len] = 0; return out;
}

/* Index of the line "[sec]", or -1. */
static int find_section(Lines *l, const char *sec) {
    char t[1024];
    for (int i = 0; i < l->n; i++) {
        char *p = l->v[i] + strspn(l->v[i], " \t"), *e = strchr(p, ']');
        if (*p == '[' && e && !strcasecmp(trim(p + 1, e - p - 1, t, sizeof t), sec)) return i;
    }
    return -1;
}

static int is_section(const char *s) { return s[strspn(s, " \t")] == '['; }

/* Index of the line "key=..." inside the section starting at line s, or -1. */
static int find_key(Lines *l, int s, const char *key) {
    char t[1024];
    for (int i = s + 1; i < l->n && !is_section(l->v[i]); i++) {
        char *eq = strchr(l->v[i], '=');
        if (eq && !strcasecmp(trim(l->v[i], eq - l->v[i], t, sizeof t), key)) return i;
    }
    return -1;
}

int GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *ret, int size, const char *file) {
    char val[4096];
    Lines l; load(file, &l);
    int s = sec && key ? find_section(&l, sec) : -1, k = s >= 0 ? find_key(&l, s, key) : -1;
    if (k >= 0) {
        char *eq = strchr(l.v[k], '=') + 1;
        size_t n = strlen(trim(eq, strlen(eq), val, sizeof val));
        if (n >= 2 && (val[0] == '"' || val[0] == '\'') && val[n - 1] == val[0]) { memmove(val, val + 1, n - 2); val[n - 2] = 0; }
    } else trim(def ? def : "", def ? strlen(def) : 0, val, sizeof val);
    release(&l);
    if (!ret || size <= 0) return 0;
    size_t n = strlen(val); if (n > (size_t)size - 1) n = size - 1;
    memcpy(ret, val, n); ret[n] = 0;
    return (int)n;
}

/* key NULL removes the section, value NULL removes the key; otherwise the key is set, the file,
 * section and key being created when missing. */
int WritePrivateProfileStringA(const char *sec, const char *key, const char *value, const char *file) {
    if (!sec || !file) return 1;
    Lines l; load(file, &l);
    int s = find_section(&l, sec), from = -1, to = -1;  /* lines [from, to) are dropped */
    char *line = NULL;
    if (!key) {
        if (s >= 0) for (from = s, to = s + 1; to < l.n && !is_section(l.v[to]); to++);
    } else {
        int k = s >= 0 ? find_key(&l, s, key) : -1;
        if (value) {
            line = malloc(strlen(key) + strlen(value) + 2); sprintf(line, "%s=%s", key, value);
            if (k >= 0) { free(l.v[k]); l.v[k] = line; line = NULL; }
            else {
                l.v = realloc(l.v, (l.n + 2) * sizeof *l.v);
                if (s < 0) { char *h = malloc(strlen(sec) + 3); sprintf(h, "[%s]", sec); l.v[l.n++] = h; s = l.n - 1; }
                int at = s + 1;  /* after the last non-blank line of the section */
                for (int i = s + 1; i < l.n && !is_section(l.v[i]); i++) if (l.v[i][strspn(l.v[i], " \t")]) at = i + 1;
                memmove(l.v + at + 1, l.v + at, (l.n - at) * sizeof *l.v); l.v[at] = line; l.n++; line = NULL;
            }
        } else if (k >= 0) from = k, to = k + 1;
    }
    FILE *f = fopen(file, "wb");
    if (f) for (int i = 0; i < l.n; i++) if (i < from || i >= to) fprintf(f, "%s\r\n", l.v[i]);
    int ok = f && !ferror(f);
    if (f && fclose(f)) ok = 0;
    release(&l);
    return ok;
}

/* ---- user32 ---- */
void *GetDesktopWindow(void) { return NULL; }  /* NULL: Mono makes a top-level window */
void *FindWindow(const void *cls, const void *title) { return NULL; }
void *GetParent(void *hwnd) { return NULL; }
void *SendMessage(void *hwnd, unsigned msg, void *wp, void *lp) { return NULL; }
int ShowWindow(void *hwnd, unsigned cmd) { return 0; }
void mouse_event(unsigned flags, unsigned x, unsigned y, unsigned data, unsigned extra) {}
short GetKeyState(int key) { return 0; }
int GetScrollPos(void *hwnd, int bar) { return 0; }
int SetScrollPos(void *hwnd, int bar, int pos, int redraw) { return 0; }
long long SetWindowRgn(void *hwnd, void *rgn, int redraw) { return 0; }
void *GetDC(void *hwnd) { return NULL; }
int ReleaseDC(void *hwnd, void *hdc) { return 1; }
int UpdateLayeredWindow(void *hwnd, void *dst, void *ptDst, void *size, void *src, void *ptSrc,
                        int key, void *blend, int flags) { return 0; }

/* ---- gdi32 ---- */
void *CreateRoundRectRgn(int l, int t, int r, int b, int w, int h) { return NULL; }
void *CreateCompatibleDC(void *hdc) { return NULL; }
int DeleteDC(void *hdc) { return 1; }
void *SelectObject(void *hdc, void *obj) { return NULL; }
int DeleteObject(void *obj) {
    static int (*dispose)(void *);
    if (!dispose) { void *g = dlopen("libgdiplus.so.0", RTLD_LAZY | RTLD_NOLOAD); if (g) dispose = (int (*)(void *))dlsym(g, "GdipDisposeImage"); }
    return obj && dispose && dispose(obj) == 0;
}

/* ---- uxtheme ---- */
int SetWindowTheme(void *hwnd, const void *app, const void *list) { return 0; }
