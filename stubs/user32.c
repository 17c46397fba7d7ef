/* Stand-in for Windows' user32.dll (FindWindowA, FindWindowExA, SendMessageA, PostMessageA),
 * which only Windows has. Built into libuser32.so and mapped to "user32" for Mono by the start
 * (stubs/start.sh) and .ci/run. The window it finds is the one the stand-in SSTV program
 * (stubs/easypal.py run) says it shows: $EASYPAL_STUB/window holds its exact title, and every
 * message sent to it is appended to $EASYPAL_STUB/messages.log, where that program shows it. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

enum { MAIN_WINDOW = 1001, NOTEBOOK = 1002, LOAD_ANY = 1003 };

static void stub_path(char *out, size_t size, const char *name)
{
    const char *root = getenv("EASYPAL_STUB");
    snprintf(out, size, "%s/%s", root && *root ? root : "/tmp/easypal-stub", name);
}

int FindWindowA(const char *class_name, const char *title)
{
    char path[4096], shown[1024];
    FILE *f;
    size_t n;
    stub_path(path, sizeof path, "window");
    f = fopen(path, "rb");
    if (!f || !class_name || !title || strcmp(class_name, "TForm1") != 0) {
        if (f) fclose(f);
        return 0;
    }
    n = fread(shown, 1, sizeof shown - 1, f);
    fclose(f);
    shown[n] = 0;
    return strcmp(shown, title) == 0 ? MAIN_WINDOW : 0;
}

int FindWindowExA(int parent, int after, const char *class_name, const char *title)
{
    (void)after; (void)title;
    if (parent != MAIN_WINDOW || !class_name) return 0;
    if (strcmp(class_name, "TTabbedNotebook") == 0) return NOTEBOOK;
    if (strcmp(class_name, "TGroupBox") == 0) return LOAD_ANY;
    return 0;
}

static int record(const char *how, int hwnd, int msg, int wparam, int lparam)
{
    char path[4096];
    FILE *f;
    if (hwnd == 0) return 0;
    stub_path(path, sizeof path, "messages.log");
    f = fopen(path, "a");
    if (!f) return 0;
    fprintf(f, "%s hwnd=%d msg=%d wparam=%d lparam=%d\n", how, hwnd, msg, wparam, lparam);
    fclose(f);
    return 1;
}

int SendMessageA(int hwnd, int msg, int wparam, int lparam)
{
    return record("SendMessage", hwnd, msg, wparam, lparam);
}

int PostMessageA(int hwnd, int msg, int wparam, int lparam)
{
    return record("PostMessage", hwnd, msg, wparam, lparam);
}
