/*
 * Stand-in for the Windows DLL entry points that the program calls through DllImport and that
 * Mono on Linux does not provide: Kernel32 CloseHandle, user32 CreateCaret, ShowCaret and
 * SetWindowLong, and gdi32 DeleteObject. Mono's dllmap sends those calls here
 * (win32compat.dll.config); GetWindowLong and SetWindowPos stay with Mono's own libMonoSupportW.
 *
 * No Win32 handles or window styles exist under Mono's X11 WinForms, so these functions report
 * what Windows reports when it has nothing to act on: the handle is not closed, the custom caret is
 * not made (the text box keeps Mono's own caret), the window style is left as it is and no GDI
 * object is deleted.
 */
#include <stdint.h>

typedef int32_t BOOL;
typedef void *HANDLE;
typedef void *HWND;
typedef void *HBITMAP;

/* No kernel object handles exist here; every handle is invalid, so the result is FALSE. */
BOOL CloseHandle(HANDLE handle)
{
    (void)handle;
    return 0;
}

/* Mono's text boxes draw their own caret; no custom caret is created, so the result is FALSE. */
BOOL CreateCaret(HWND window, HBITMAP bitmap, int32_t width, int32_t height)
{
    (void)window; (void)bitmap; (void)width; (void)height;
    return 0;
}

/* No custom caret was created, so there is none to show: FALSE. */
BOOL ShowCaret(HWND window)
{
    (void)window;
    return 0;
}

/* No GDI object handles exist here; nothing is deleted, so the result is FALSE. */
BOOL DeleteObject(HANDLE object)
{
    (void)object;
    return 0;
}

/* Window styles are not kept by Mono (its GetWindowLong reports 0); the previous value is 0. */
int32_t SetWindowLong(HWND window, int32_t index, int32_t value)
{
    (void)window; (void)index; (void)value;
    return 0;
}
