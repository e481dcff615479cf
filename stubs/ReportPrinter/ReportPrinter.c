/*
 * ReportPrinter.dll の代替（stand-in for the report printing engine ReportPrinter.dll, for Mono on Linux）
 *
 * 005 PCPP01 が宣言する2つの関数だけを持つ:
 *   ReportPrint(XMLFile, CsvFile, PrintMode, PrintName, ErrCode, ErrMessage)
 *     様式(XML)にデータ(CSV)を当てはめた帳票を印刷する（FDZ10000 の問い合わせ票）
 *   ReportPrintXcp(XCPFile, PrintMode, PrinterName, ErrCode, ErrMessage)
 *     印刷用ファイル(.xcp)を印刷する（FDA01001 の印刷物）
 * プリンタは機器なので紙には出さず、頼まれた印刷（ファイルとプリンタ名）を記録ファイルに1行書いて 0（成功）を返す:
 *   ReportPrint<TAB>様式ファイル<TAB>データファイル<TAB>プリンタ名
 *   ReportPrintXcp<TAB>印刷用ファイル<TAB>プリンタ名
 * 記録ファイルは stubs/Record.vb と同じ（環境変数 STUBS_RECORD、既定は一時フォルダの stubs_record.txt）。
 * 印刷するファイルが無い・読めないときは印刷できないので、記録せずに ErrCode と ErrMessage を入れて 1 を返す。
 * 005 の App.config（Kaigo_D.exe.config）の dllmap が ReportPrinter.dll をこのライブラリ(libReportPrinter.so)に向ける。
 *
 * ReportPrintXcp は Declare なので、文字列は書き戻せる文字列(VBByRefStr)として UTF-8 で渡る。Mono は呼出後に
 * 元の文字数と同じバイト数から文字列を作り直すので、使い終えた文字列は stubs/settle.h の settle で
 * その文字数のバイトに収まる先頭だけを残す（ASCII だけの文字列は変わらない）。
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include "../settle.h"

/* Windows のパスの \ を / にして、読めるファイルかを見る */
static int readable(const char *path)
{
    char *p = strdup(path ? path : ""), *c;
    int ok;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    ok = *p != '\0' && access(p, R_OK) == 0;
    free(p);
    return ok;
}

static int fail(const char *file, int *err_code, char *err_message)
{
    *err_code = 2; /* ファイルが見つからない */
    if (err_message != NULL)
        snprintf(err_message, 1024, "印刷するファイルがありません。(%s)", file ? file : "");
    return 1;
}

static void record(const char *line)
{
    const char *file = getenv("STUBS_RECORD");
    char tmp[4096];
    FILE *f;
    if (file == NULL || *file == '\0') {
        const char *dir = getenv("TMPDIR");
        snprintf(tmp, sizeof(tmp), "%s/stubs_record.txt", dir && *dir ? dir : "/tmp");
        file = tmp;
    }
    f = fopen(file, "a");
    if (f != NULL) {
        fputs(line, f);
        fclose(f);
    }
}

int ReportPrint(char *xml_file, char *csv_file, int print_mode, char *print_name, int *err_code, char *err_message)
{
    char *line;
    (void)print_mode;
    if (!readable(xml_file))
        return fail(xml_file, err_code, err_message);
    if (!readable(csv_file))
        return fail(csv_file, err_code, err_message);
    line = malloc(strlen(xml_file) + strlen(csv_file) + strlen(print_name ? print_name : "") + 32);
    sprintf(line, "ReportPrint\t%s\t%s\t%s\n", xml_file, csv_file, print_name ? print_name : "");
    record(line);
    free(line);
    *err_code = 0;
    return 0;
}

int ReportPrintXcp(char *xcp_file, int print_mode, char *printer_name, int *err_code, char *err_message)
{
    int ret = 0;
    (void)print_mode;
    if (!readable(xcp_file)) {
        ret = fail(xcp_file, err_code, err_message);
    } else {
        char *line = malloc(strlen(xcp_file) + strlen(printer_name ? printer_name : "") + 32);
        sprintf(line, "ReportPrintXcp\t%s\t%s\n", xcp_file, printer_name ? printer_name : "");
        record(line);
        free(line);
        *err_code = 0;
    }
    settle(xcp_file);
    settle(printer_name);
    return ret;
}
