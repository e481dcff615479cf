/*
 * user32.dll の代替（stand-in for the Windows user32.dll, for Mono on Linux）
 *
 * Declare 文で user32 から呼ばれている関数だけを持つ: SetWindowPos（001 PDZ10000 が宣言し、FDZ10000 が
 * サポート情報の画面を重なりの先頭に置くのに呼ぶ）。
 * ここのウィンドウは Mono の Windows Forms（X11）が持ち、Win32 のウィンドウハンドルは無いので、何もせずに
 * 成功（0 以外）を返す。001 の NORVERO.dll.config の dllmap が user32 をこのライブラリ(libuser32.so)に向ける。
 */
int SetWindowPos(int hwnd, int hwnd_insert_after, int x, int y, int cx, int cy, int flags)
{
    (void)hwnd;
    (void)hwnd_insert_after;
    (void)x;
    (void)y;
    (void)cx;
    (void)cy;
    (void)flags;
    return 1;
}
