/*
 * UnLHA32.DLL の代替（stand-in for the LZH archiver library UnLHA32.DLL, for Mono on Linux）
 *
 * 005 MDZ00000 が Declare する関数だけを持つ: Unlha, UnlhaCheckArchive, UnlhaGetBackGroundMode,
 * UnlhaSetBackGroundMode。005 の App.config（Kaigo_D.exe.config）の dllmap が UnLHA32.DLL をこのライブラリ
 * (libUnLHA32.so) に向ける。書庫の読出しは Debian の liblhasa、書庫の作成は自前（無圧縮 -lh0- のレベル2ヘッダ）。
 *
 * Unlha(hwnd, コマンドライン, 出力バッファ, その大きさ) が受けるコマンドライン（呼出元が作る形）:
 *   e [オプション] 書庫 展開先\              書庫の全ファイルを展開先に展開する（-x1 でパス付き。呼出元はいつも -x1）
 *   u [オプション] 書庫 基準フォルダ\ フォルダ\*.*
 *                                            基準フォルダから見たフォルダの中身（サブフォルダを含む）を新しい書庫にする
 *                                            （呼出元は空にした作業フォルダに作るので、既にある書庫への追加はしない）
 * 語は空白で区切り、" で囲んだ部分の空白は語に含め、" は取り除く（"a\""b" は a\b）。末尾が \ の語はフォルダ。
 * - で始まる語はオプションで、-x1 のほかは結果を変えない。書庫の中のパスの区切りは \、名前は Shift_JIS(CP932)。
 * 戻り値は 0 が成功、失敗は MDZ00000 の ERROR_* の値（書庫でない、書庫が壊れている、CRC が合わない等）。
 * 出力バッファ（呼出元は大きさ 0 か、NUL で埋めた文字列）には何も書かない。
 * UnlhaCheckArchive(書庫, モード) は書庫として読め、全ファイルの CRC が合えば 1、そうでなければ 0 を返す。
 *
 * Declare の ByVal String は書き戻せる文字列(VBByRefStr)として UTF-8 で渡るので、使い終えた文字列は
 * stubs/settle.h の settle で、その文字数のバイトに収まる先頭だけを残す。
 */
#define _GNU_SOURCE /* fnmatch の FNM_CASEFOLD */
#include <dirent.h>
#include <errno.h>
#include <fnmatch.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <time.h>
#include <lhasa.h>
#include "../settle.h"

/* MDZ00000 のエラー番号 */
#define ERROR_FILE_CRC 0x800C
#define ERROR_FILE_OPEN 0x800D
#define ERROR_MAKEDIRECTORY 0x8012
#define ERROR_CANNOT_WRITE 0x8013
#define ERROR_HEADER_BROKEN 0x8017
#define ERROR_ARC_FILE_OPEN 0x8018
#define ERROR_NOT_ARC_FILE 0x8019
#define ERROR_FILE_STYLE 0x801B
#define ERROR_COMMAND_NAME 0x801C
#define ERROR_NOT_SUPPORT 0x8023

#define MAX_WORDS 64

static int background_mode = 0;

/* 文字コード変換（書庫の名前は CP932、ファイルシステムは UTF-8）。変換できなければそのまま */
static char *convert(const char *to, const char *from, const char *src)
{
    size_t len = strlen(src), outleft = len * 3 + 1;
    char *out = calloc(1, outleft), *o = out, *in = (char *)src;
    iconv_t cd = iconv_open(to, from);
    if (cd == (iconv_t)-1 || iconv(cd, &in, &len, &o, &outleft) == (size_t)-1) {
        strcpy(out, src);
    }
    if (cd != (iconv_t)-1)
        iconv_close(cd);
    return out;
}

/* Windows のパスの \ を / にする（その場で） */
static void unix_path(char *p)
{
    for (; *p; p++)
        if (*p == '\\')
            *p = '/';
}

/* コマンドラインを語に分ける。戻り値は語の数 */
static int split_words(const char *cmd, char **words)
{
    int n = 0;
    const char *p = cmd;
    while (*p && n < MAX_WORDS) {
        char *w;
        int quoted = 0, len = 0;
        while (*p == ' ' || *p == '\t')
            p++;
        if (!*p)
            break;
        w = malloc(strlen(p) + 1);
        while (*p && (quoted || (*p != ' ' && *p != '\t'))) {
            if (*p == '"')
                quoted = !quoted;
            else
                w[len++] = *p;
            p++;
        }
        w[len] = '\0';
        words[n++] = w;
    }
    return n;
}

static int is_folder_word(const char *w)
{
    size_t n = strlen(w);
    return n > 0 && (w[n - 1] == '\\' || w[n - 1] == '/');
}

/* フォルダを親から順に作る */
static int make_dirs(const char *path)
{
    char *p = strdup(path), *c;
    int ok = 1;
    for (c = p + 1; *c; c++) {
        if (*c == '/') {
            *c = '\0';
            if (mkdir(p, 0777) != 0 && errno != EEXIST)
                ok = 0;
            *c = '/';
        }
    }
    if (mkdir(p, 0777) != 0 && errno != EEXIST)
        ok = 0;
    free(p);
    return ok;
}

/* ---- 書庫の読出し（liblhasa）---- */

static int source_read(void *handle, void *buf, size_t len)
{
    return (int)fread(buf, 1, len, (FILE *)handle);
}

static void source_close(void *handle)
{
    fclose((FILE *)handle);
}

/* ヘッダを読めなかった所（at）が書庫の終わり（0 のバイトかファイルの終わり）か */
static int at_end(FILE *f, long at)
{
    int c;
    fseek(f, at, SEEK_SET);
    c = fgetc(f);
    return c == 0 || c == EOF;
}

static const LHAInputStreamType source_type = {source_read, NULL, source_close};

/* 書庫の中のパス（path + filename）を UTF-8 で。with_path が 0 ならファイル名だけ */
static char *entry_name(LHAFileHeader *h, int with_path)
{
    size_t n = (h->path ? strlen(h->path) : 0) + (h->filename ? strlen(h->filename) : 0) + 1;
    char *raw = calloc(1, n), *name;
    if (with_path && h->path)
        strcat(raw, h->path);
    if (h->filename)
        strcat(raw, h->filename);
    name = convert("UTF-8", "CP932", raw);
    free(raw);
    unix_path(name);
    return name;
}

/*
 * 書庫を読む。dest が NULL なら全ファイルの CRC を確かめるだけ、そうでなければ dest に展開する。
 * 戻り値は 0 か ERROR_*
 */
static int read_archive(const char *archive, const char *dest, int with_path)
{
    FILE *f;
    LHAInputStream *stream;
    LHAReader *reader;
    LHAFileHeader *h;
    int count = 0, ret = 0;
    long at = 0;

    f = fopen(archive, "rb");
    if (f == NULL)
        return ERROR_ARC_FILE_OPEN;
    stream = lha_input_stream_new(&source_type, f);
    reader = lha_reader_new(stream);
    lha_reader_set_dir_policy(reader, LHA_READER_DIR_PLAIN);
    /* 各ファイルの中身は読み切る（展開か CRC の確認）ので、次のヘッダはいつも今の位置から始まる */
    while (ret == 0 && (at = ftell(f), h = lha_reader_next_file(reader)) != NULL) {
        char *name = entry_name(h, with_path);
        count++;
        if (dest == NULL) {
            if (strcmp(h->compress_method, LHA_COMPRESS_TYPE_DIR) != 0 && !lha_reader_check(reader, NULL, NULL))
                ret = ERROR_FILE_CRC;
        } else {
            char *out = malloc(strlen(dest) + strlen(name) + 2), *slash;
            sprintf(out, "%s/%s", dest, name);
            if (strcmp(h->compress_method, LHA_COMPRESS_TYPE_DIR) == 0) {
                if (with_path && !make_dirs(out))
                    ret = ERROR_MAKEDIRECTORY;
            } else {
                slash = strrchr(out, '/');
                *slash = '\0';
                if (!make_dirs(out))
                    ret = ERROR_MAKEDIRECTORY;
                *slash = '/';
                if (ret == 0 && !lha_reader_extract(reader, out, NULL, NULL))
                    ret = ERROR_FILE_CRC;
            }
            free(out);
        }
        free(name);
    }
    /* 書庫の終わりでない所でヘッダが読めなかった（書庫でない、途中で切れている） */
    if (ret == 0 && (count == 0 || !at_end(f, at)))
        ret = count == 0 ? ERROR_FILE_STYLE : ERROR_HEADER_BROKEN;
    lha_reader_free(reader);
    lha_input_stream_free(stream);
    return ret;
}

/* ---- 書庫の作成（無圧縮 -lh0-、レベル2ヘッダ）---- */

static unsigned short crc16(unsigned short crc, const unsigned char *p, size_t n)
{
    while (n--) {
        int i;
        crc ^= *p++;
        for (i = 0; i < 8; i++)
            crc = (crc & 1) ? (crc >> 1) ^ 0xA001 : crc >> 1;
    }
    return crc;
}

static void put16(unsigned char *p, unsigned int v)
{
    p[0] = v & 0xFF;
    p[1] = (v >> 8) & 0xFF;
}

static void put32(unsigned char *p, unsigned long v)
{
    put16(p, v & 0xFFFF);
    put16(p + 2, (v >> 16) & 0xFFFF);
}

/* 1件を書く。rel は基準フォルダからのパス（/ 区切り、UTF-8）、full は実際のパス */
static int write_entry(FILE *out, const char *rel, const char *full, int is_dir)
{
    unsigned char header[4096], *data = NULL;
    char *name = convert("CP932", "UTF-8", rel), *base = strrchr(name, '/');
    size_t dirlen = 0, baselen, size = 0, pos, i;
    unsigned short crc = 0;
    struct stat st;

    if (stat(full, &st) != 0) {
        free(name);
        return ERROR_FILE_OPEN;
    }
    if (is_dir) {
        dirlen = strlen(name) + 1; /* フォルダ名そのものが、区切りで終わるパス */
        baselen = 0;
    } else {
        FILE *f = fopen(full, "rb");
        if (f == NULL) {
            free(name);
            return ERROR_FILE_OPEN;
        }
        size = (size_t)st.st_size;
        data = malloc(size ? size : 1);
        if (fread(data, 1, size, f) != size) {
            fclose(f);
            free(data);
            free(name);
            return ERROR_FILE_OPEN;
        }
        fclose(f);
        crc = crc16(0, data, size);
        dirlen = base ? (size_t)(base - name) + 1 : 0;
        baselen = strlen(base ? base + 1 : name);
    }
    if (26 + 5 + 3 + baselen + 3 + dirlen + 1 > sizeof(header)) {
        free(data);
        free(name);
        return ERROR_NOT_SUPPORT;
    }
    memset(header, 0, sizeof(header));
    memcpy(header + 2, is_dir ? "-lhd-" : "-lh0-", 5);
    put32(header + 7, size);
    put32(header + 11, size);
    put32(header + 15, (unsigned long)st.st_mtime);
    header[19] = 0x20;
    header[20] = 2;
    put16(header + 21, crc);
    header[23] = 'M';
    pos = 24;
    /* 共通ヘッダ（ヘッダの CRC） */
    put16(header + pos, 5);
    pos += 2;
    header[pos] = 0x00;
    pos += 3;
    /* ファイル名 */
    if (baselen > 0) {
        put16(header + pos, 3 + baselen);
        pos += 2;
        header[pos] = 0x01;
        memcpy(header + pos + 1, base ? base + 1 : name, baselen);
        pos += 1 + baselen;
    }
    /* フォルダ名（区切りは 0xFF、0xFF で終わる） */
    if (dirlen > 0) {
        put16(header + pos, 3 + dirlen);
        pos += 2;
        header[pos] = 0x02;
        for (i = 0; i + 1 < dirlen; i++)
            header[pos + 1 + i] = name[i] == '/' ? 0xFF : (unsigned char)name[i];
        header[pos + dirlen] = 0xFF;
        pos += 1 + dirlen;
    }
    put16(header + pos, 0);
    pos += 2;
    /* ヘッダの大きさの下位バイトが 0 だと書庫の終わりと読まれるので 1 バイト足す */
    if ((pos & 0xFF) == 0)
        pos++;
    put16(header, pos);
    put16(header + 27, crc16(0, header, pos));
    if (fwrite(header, 1, pos, out) != pos || (size > 0 && fwrite(data, 1, size, out) != size)) {
        free(data);
        free(name);
        return ERROR_CANNOT_WRITE;
    }
    free(data);
    free(name);
    return 0;
}

/* フォルダ full（書庫の中では rel）の中で pattern に合うものを、サブフォルダの中身も含めて書く */
static int write_folder(FILE *out, const char *full, const char *rel, const char *pattern)
{
    DIR *d = opendir(full);
    struct dirent *e;
    int ret = 0;
    if (d == NULL)
        return ERROR_FILE_OPEN;
    while (ret == 0 && (e = readdir(d)) != NULL) {
        char *f, *r;
        struct stat st;
        if (strcmp(e->d_name, ".") == 0 || strcmp(e->d_name, "..") == 0)
            continue;
        /* DOS の *.* は拡張子の無い名前にも合う */
        if (pattern && strcmp(pattern, "*.*") != 0 && fnmatch(pattern, e->d_name, FNM_CASEFOLD) != 0)
            continue;
        f = malloc(strlen(full) + strlen(e->d_name) + 2);
        r = malloc(strlen(rel) + strlen(e->d_name) + 2);
        sprintf(f, "%s/%s", full, e->d_name);
        sprintf(r, "%s%s%s", rel, *rel ? "/" : "", e->d_name);
        if (stat(f, &st) != 0) {
            ret = ERROR_FILE_OPEN;
        } else if (S_ISDIR(st.st_mode)) {
            ret = write_entry(out, r, f, 1);
            if (ret == 0)
                ret = write_folder(out, f, r, NULL);
        } else {
            ret = write_entry(out, r, f, 0);
        }
        free(f);
        free(r);
    }
    closedir(d);
    return ret;
}

static int pack(const char *archive, char **words, int count)
{
    const char *base = "";
    FILE *out;
    int i, ret = 0;
    struct stat st;

    if (stat(archive, &st) == 0)
        return ERROR_NOT_SUPPORT;
    out = fopen(archive, "wb");
    if (out == NULL)
        return ERROR_CANNOT_WRITE;
    for (i = 0; i < count && ret == 0; i++) {
        char *spec = words[i], *full, *slash, *pattern;
        if (is_folder_word(spec)) {
            base = spec;
            continue;
        }
        /* フォルダ\パターン：フォルダの中のパターンに合うもの */
        full = malloc(strlen(base) + strlen(spec) + 2);
        sprintf(full, "%s%s", base, spec);
        slash = strrchr(spec, '/');
        pattern = slash ? slash + 1 : spec;
        if (slash) {
            *slash = '\0';
            full[strlen(full) - strlen(pattern) - 1] = '\0';
        } else {
            full[strlen(full) - strlen(pattern)] = '\0';
        }
        ret = write_folder(out, *full ? full : ".", slash ? spec : "", pattern);
        free(full);
    }
    /* 書庫の終わり */
    if (fputc(0, out) == EOF)
        ret = ret ? ret : ERROR_CANNOT_WRITE;
    if (fclose(out) != 0)
        ret = ret ? ret : ERROR_CANNOT_WRITE;
    if (ret != 0)
        remove(archive);
    return ret;
}

int Unlha(int hwnd, char *cmd_line, char *output, int size)
{
    char *words[MAX_WORDS], *files[MAX_WORDS];
    const char *archive = NULL, *dest = NULL;
    int count, i, nfiles = 0, with_path = 0, ret;
    (void)hwnd;
    (void)output;
    (void)size;

    count = split_words(cmd_line ? cmd_line : "", words);
    for (i = 0; i < count; i++)
        unix_path(words[i]);
    for (i = 1; i < count; i++) {
        if (words[i][0] == '-') {
            if (strcasecmp(words[i], "-x1") == 0)
                with_path = 1;
        } else if (archive == NULL) {
            archive = words[i];
        } else {
            files[nfiles++] = words[i];
        }
    }
    if (count == 0 || strlen(words[0]) != 1) {
        ret = ERROR_COMMAND_NAME;
    } else if (archive == NULL) {
        ret = ERROR_NOT_ARC_FILE;
    } else if (strcasecmp(words[0], "e") == 0) {
        for (i = 0; i < nfiles; i++)
            if (is_folder_word(files[i]))
                dest = files[i];
        ret = read_archive(archive, dest ? dest : ".", with_path);
    } else if (strcasecmp(words[0], "u") == 0) {
        ret = pack(archive, files, nfiles);
    } else {
        ret = ERROR_COMMAND_NAME;
    }
    for (i = 0; i < count; i++)
        free(words[i]);
    settle(cmd_line);
    return ret;
}

int UnlhaCheckArchive(char *file_name, int mode)
{
    char *path = strdup(file_name ? file_name : "");
    int ok;
    (void)mode;
    unix_path(path);
    ok = read_archive(path, NULL, 1) == 0;
    free(path);
    settle(file_name);
    return ok;
}

int UnlhaGetBackGroundMode(void)
{
    return background_mode;
}

int UnlhaSetBackGroundMode(int mode)
{
    background_mode = mode;
    return 1;
}
