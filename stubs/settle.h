/*
 * 代替（stubs/）のネイティブライブラリに共通: Declare の ByVal String の後始末（kernel32.c, ReportPrinter.c, UnLHA32.c が使う）
 */
#ifndef STUBS_SETTLE_H
#define STUBS_SETTLE_H
#include <string.h>

/*
 * VB の Declare は ByVal String を書き戻し可能な文字列(VBByRefStr)として渡す。Mono は呼出後に、バッファの先頭から
 * 元の文字列の文字数と同じバイト数だけを UTF-8 として読んで文字列を作り直すので、日本語を含む入力の文字列では
 * 文字の途中で切れて例外になる。入力に使い終えた文字列は、その文字数のバイトに収まる先頭の文字だけを残し、
 * 残りを NUL にしておく（ASCII だけの文字列は変わらない）。
 */
static void settle(char *s)
{
    size_t units = 0, len, i, keep;
    if (s == NULL)
        return;
    len = strlen(s);
    for (i = 0; i < len; i++) {
        unsigned char c = (unsigned char)s[i];
        if ((c & 0xC0) != 0x80)
            units += c >= 0xF0 ? 2 : 1;
    }
    if (len <= units)
        return;
    for (keep = units; keep > 0 && ((unsigned char)s[keep] & 0xC0) == 0x80; keep--)
        ;
    memset(s + keep, 0, units - keep);
}

#endif
