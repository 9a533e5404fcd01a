/*
 * Stand-in for user32.dll, the Windows DLL that WindowsApplication1's TextBoxExtensions calls.
 * It is not Windows: it holds SendMessageW alone, writes the message number, wParam and the
 * UTF-16 text it receives to stderr, and returns 1, as EM_SETCUEBANNER does on success.
 * The build compiles it to libuser32.so beside WindowsApplication1.exe, where Mono finds it.
 */
#include <stdint.h>
#include <stdio.h>

intptr_t SendMessageW(void *hWnd, uint32_t msg, intptr_t wParam, const uint16_t *lParam)
{
    fprintf(stderr, "SendMessageW: message 0x%X, wParam %ld, text \"", msg, (long)wParam);
    for (; lParam && *lParam; lParam++) {
        uint32_t c = *lParam;
        if (c >= 0xD800 && c < 0xDC00 && lParam[1] >= 0xDC00 && lParam[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++lParam - 0xDC00);
        if (c < 0x80)
            fputc((int)c, stderr);
        else if (c < 0x800)
            fprintf(stderr, "%c%c", 0xC0 | (c >> 6), 0x80 | (c & 0x3F));
        else if (c < 0x10000)
            fprintf(stderr, "%c%c%c", 0xE0 | (c >> 12), 0x80 | ((c >> 6) & 0x3F), 0x80 | (c & 0x3F));
        else
            fprintf(stderr, "%c%c%c%c", 0xF0 | (c >> 18), 0x80 | ((c >> 12) & 0x3F), 0x80 | ((c >> 6) & 0x3F), 0x80 | (c & 0x3F));
    }
    fprintf(stderr, "\"\n");
    (void)hWnd;
    return 1;
}
