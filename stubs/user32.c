/* Stands in for user32's PostMessageA, a Windows DLL that Mono can't load here. It hands each call
   on to the Visual Basic stand-in main window (stubs/Application.vb), which registers itself with
   SetPostMessage and does the work. */
typedef int (*post_message_t)(int hwnd, int msg, int wparam, int lparam);
static post_message_t post_message;

void SetPostMessage(post_message_t callback) { post_message = callback; }

long PostMessageA(int hwnd, int msg, int wparam, int lparam)
{
    return post_message ? post_message(hwnd, msg, wparam, lparam) : 0;
}
