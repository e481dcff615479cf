/*
 * kernel32 の代替（stand-in for the Windows kernel32.dll, for Mono on Linux）
 *
 * Declare 文で kernel32 から呼ばれている関数だけを持つ:
 *   GetPrivateProfileStringA, WritePrivateProfileStringA, GetProfileStringA,
 *   SetCurrentDirectoryA, Sleep
 * （Declare Auto の GetPrivateProfileString は、Mono が末尾に A を付けて GetPrivateProfileStringA を見つける。）
 * 各アセンブリの横の .dll.config / .exe.config の dllmap が kernel32 をこのライブラリ(libkernel32.so)に向ける。
 *
 * iniファイルの書式は KDS_DL_COMMON.CommonManager.ProfileGet/ProfileSet と同じ:
 *   セクション名・キー名は大文字小文字を区別しない、値は前後の空白を除き、前後が同じ引用符なら外す、
 *   ; で始まる行はコメント、無いセクション・キーは追加する、ファイルは Shift_JIS(CP932)・改行 CRLF。
 * Mono は Ansi/Auto の文字列を UTF-8 で渡すので、ファイルの CP932 と UTF-8 の間を iconv で変換する。
 * 戻す文字列は呼出元のバッファの大きさ nSize（バイト）に収まるように切り詰め、NUL で終え、写した数を返す。
 * Windows のパス区切り(\)は / として扱う。
 * win.ini の場所は環境変数 KERNEL32_WIN_INI（既定は ~/.config/win.ini）。
 *
 * Mono（6.8）での Declare の文字列の渡り方（確かめた結果）:
 *   ByVal String は書き戻せる文字列(VBByRefStr)として UTF-8 のバッファで渡り、呼出後に元の文字数と同じバイト数から
 *   文字列が作り直される（stubs/settle.h の settle を参照。日本語を含む入力を変数で渡すと、その変数には先頭の文字だけが残る）。
 *   ByRef String（AnsiBStr）は Mono が扱えず、呼ぶ前に MarshalDirectiveException になる（005 PCPP01 の GetProfileStringA）。
 *   ByVal String に Nothing を渡すと、呼出後に NullReferenceException になる。
 */
#include <errno.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>
#include "../settle.h"

#define INI_CODE "CP932"

typedef struct {
    char **line;
    int count;
    int cap;
} Lines;

/* 文字コード変換。変換できない文字は ? にする */
static char *convert(const char *to, const char *from, const char *src, size_t len)
{
    iconv_t cd = iconv_open(to, from);
    size_t outcap = len * 3 + 1;
    char *out = malloc(outcap);
    char *in = (char *)src, *o = out;
    size_t inleft = len, outleft = outcap - 1;

    if (cd == (iconv_t)-1) {
        memcpy(out, src, len);
        out[len] = '\0';
        return out;
    }
    while (inleft > 0 && iconv(cd, &in, &inleft, &o, &outleft) == (size_t)-1) {
        if (errno == E2BIG)
            break;
        /* 不正なバイト、または変換先に無い文字：1文字を ? にして進む */
        *o++ = '?';
        outleft--;
        in++;
        inleft--;
        if (strcmp(from, "UTF-8") == 0)
            while (inleft > 0 && ((unsigned char)*in & 0xC0) == 0x80) {
                in++;
                inleft--;
            }
    }
    *o = '\0';
    iconv_close(cd);
    return out;
}

/* Windows のパスの \ を / にしたコピー */
static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static void lines_add(Lines *ls, int at, char *s)
{
    if (ls->count == ls->cap) {
        ls->cap = ls->cap ? ls->cap * 2 : 16;
        ls->line = realloc(ls->line, sizeof(char *) * ls->cap);
    }
    memmove(&ls->line[at + 1], &ls->line[at], sizeof(char *) * (ls->count - at));
    ls->line[at] = s;
    ls->count++;
}

static void lines_free(Lines *ls)
{
    int i;
    for (i = 0; i < ls->count; i++)
        free(ls->line[i]);
    free(ls->line);
}

/* iniファイルを UTF-8 の行に読む。ファイルが無ければ 0 行 */
static void ini_read(const char *path, Lines *ls)
{
    FILE *f;
    long size;
    char *raw, *text, *p, *nl;

    memset(ls, 0, sizeof(*ls));
    f = fopen(path, "rb");
    if (!f)
        return;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    raw = malloc(size + 1);
    size = (long)fread(raw, 1, size, f);
    fclose(f);
    text = convert("UTF-8", INI_CODE, raw, size);
    free(raw);
    for (p = text; *p; p = nl + 1) {
        size_t n;
        nl = strchr(p, '\n');
        n = nl ? (size_t)(nl - p) : strlen(p);
        if (n > 0 && p[n - 1] == '\r')
            n--;
        lines_add(ls, ls->count, strndup(p, n));
        if (!nl)
            break;
    }
    free(text);
}

/* 行を CRLF で CP932 のファイルに書く */
static int ini_write(const char *path, Lines *ls)
{
    FILE *f = fopen(path, "wb");
    int i, ok = 1;
    if (!f)
        return 0;
    for (i = 0; i < ls->count; i++) {
        char *s = convert(INI_CODE, "UTF-8", ls->line[i], strlen(ls->line[i]));
        if (fputs(s, f) < 0 || fputs("\r\n", f) < 0)
            ok = 0;
        free(s);
    }
    if (fclose(f) != 0)
        ok = 0;
    return ok;
}

/* 空白か（ASCII の空白と全角空白） */
static int space_len(const char *s)
{
    if (*s == ' ' || *s == '\t' || *s == '\r' || *s == '\n' || *s == '\v' || *s == '\f')
        return 1;
    if (strncmp(s, "\xE3\x80\x80", 3) == 0)
        return 3;
    return 0;
}

/* s から n バイトの前後の空白を除いた範囲を返す */
static const char *trim(const char *s, size_t n, size_t *out)
{
    const char *e = s + n;
    int k;
    while (s < e && (k = space_len(s)) > 0)
        s += k;
    while (e > s) {
        if (space_len(e - 1) == 1)
            e--;
        else if (e - s >= 3 && space_len(e - 3) == 3)
            e -= 3;
        else
            break;
    }
    *out = (size_t)(e - s);
    return s;
}

static int same_name(const char *s, size_t n, const char *name)
{
    return strlen(name) == n && strncasecmp(s, name, n) == 0;
}

static int is_section(const char *line)
{
    size_t n;
    const char *s = trim(line, strlen(line), &n);
    return n > 0 && *s == '[' && memchr(s, ']', n) != NULL;
}

static int find_section(Lines *ls, const char *section)
{
    int i;
    for (i = 0; i < ls->count; i++)
        if (is_section(ls->line[i])) {
            const char *s = strchr(ls->line[i], '[') + 1;
            size_t n;
            s = trim(s, (size_t)(strchr(s, ']') - s), &n);
            if (same_name(s, n, section))
                return i;
        }
    return -1;
}

static int find_key(Lines *ls, const char *section, const char *key)
{
    int i = find_section(ls, section);
    if (i < 0)
        return -1;
    for (i++; i < ls->count && !is_section(ls->line[i]); i++) {
        const char *line = ls->line[i], *eq = strchr(line, '='), *k;
        size_t n;
        if (eq == NULL || eq == line || *trim(line, strlen(line), &n) == ';')
            continue;
        k = trim(line, (size_t)(eq - line), &n);
        if (same_name(k, n, key))
            return i;
    }
    return -1;
}

/* 値を呼出元のバッファに写す（UTF-8 の文字の途中では切らない） */
static unsigned int copy_out(const char *value, size_t len, char *buf, unsigned int size)
{
    if (size == 0)
        return 0;
    if (len > size - 1) {
        len = size - 1;
        while (len > 0 && ((unsigned char)value[len] & 0xC0) == 0x80)
            len--;
    }
    memcpy(buf, value, len);
    buf[len] = '\0';
    return (unsigned int)len;
}

/* ini ファイルから値を読む（GetPrivateProfileStringA と GetProfileStringA の本体） */
static unsigned int get_profile(const char *app, const char *key, const char *def,
                                char *buf, unsigned int size, const char *file)
{
    Lines ls;
    char *path = unix_path(file);
    int i;
    unsigned int n;

    ini_read(path, &ls);
    free(path);
    i = find_key(&ls, app, key);
    if (i < 0) {
        n = copy_out(def ? def : "", def ? strlen(def) : 0, buf, size);
    } else {
        size_t len;
        const char *v = strchr(ls.line[i], '=') + 1;
        v = trim(v, strlen(v), &len);
        /* 前後が同じ引用符で囲まれている場合は取り除く */
        if (len >= 2 && (*v == '"' || *v == '\'') && v[len - 1] == *v) {
            v++;
            len -= 2;
        }
        n = copy_out(v, len, buf, size);
    }
    lines_free(&ls);
    return n;
}

unsigned int GetPrivateProfileStringA(char *app, char *key, char *def, char *buf, unsigned int size, char *file)
{
    unsigned int n = get_profile(app, key, def, buf, size, file);
    settle(app);
    settle(key);
    settle(def);
    settle(file);
    return n;
}

int WritePrivateProfileStringA(char *app, char *key, char *value, char *file)
{
    Lines ls;
    char *path = unix_path(file), *line;
    int i, ok;

    /* Windows は値が NULL ならキーを削除するが、Mono は Declare の ByVal String に Nothing を渡すと
       呼出後に NullReferenceException になるので、その形はここまで来ても使えない。書かずに失敗を返す */
    if (value == NULL) {
        free(path);
        return 0;
    }
    ini_read(path, &ls);
    i = find_key(&ls, app, key);
    line = malloc(strlen(key) + strlen(value) + 2);
    sprintf(line, "%s=%s", key, value);
    if (i >= 0) {
        free(ls.line[i]);
        ls.line[i] = line;
    } else {
        int s = find_section(&ls, app);
        if (s < 0) {
            char *sec = malloc(strlen(app) + 3);
            sprintf(sec, "[%s]", app);
            lines_add(&ls, ls.count, sec);
            lines_add(&ls, ls.count, line);
        } else {
            /* セクションの最後の値の後ろに追加する */
            int last = s;
            for (i = s + 1; i < ls.count && !is_section(ls.line[i]); i++) {
                size_t n;
                trim(ls.line[i], strlen(ls.line[i]), &n);
                if (n > 0)
                    last = i;
            }
            lines_add(&ls, last + 1, line);
        }
    }
    ok = ini_write(path, &ls);
    free(path);
    lines_free(&ls);
    settle(app);
    settle(key);
    settle(value);
    settle(file);
    return ok;
}

/* win.ini から読む。win.ini の場所は環境変数 KERNEL32_WIN_INI、無ければ ~/.config/win.ini */
unsigned int GetProfileStringA(char *app, char *key, char *def, char *buf, unsigned int size)
{
    const char *file = getenv("KERNEL32_WIN_INI");
    char home_ini[4096];
    unsigned int n;
    if (file == NULL || *file == '\0') {
        snprintf(home_ini, sizeof(home_ini), "%s/.config/win.ini", getenv("HOME") ? getenv("HOME") : "");
        file = home_ini;
    }
    n = get_profile(app, key, def, buf, size, file);
    settle(app);
    settle(key);
    settle(def);
    return n;
}

int SetCurrentDirectoryA(char *dir)
{
    char *path = unix_path(dir);
    int ok = chdir(path) == 0;
    free(path);
    settle(dir);
    return ok;
}

void Sleep(unsigned int ms)
{
    struct timespec t;
    t.tv_sec = ms / 1000;
    t.tv_nsec = (long)(ms % 1000) * 1000000L;
    nanosleep(&t, NULL);
}
