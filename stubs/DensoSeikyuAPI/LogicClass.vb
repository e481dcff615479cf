''' <summary>
''' 伝送請求APIの代替（stand-in）: 請求サーバへの呼出し。サーバはフォルダのファイル（ApiServer）。
''' 呼出元が最後に渡すTrueは意味が分からないので使わない。
''' </summary>
Namespace LogicClass

    ''' <summary>
    ''' 署名送信（請求ファイルの送信、取消依頼、状態・点検結果・取消結果の取得）
    ''' claims\&lt;到達番号&gt;\claim.txt に請求1件、soshin\ に送られたファイル、tenken\ に点検結果、torikeshi\ に取消結果
    ''' （どちらも kekka.txt があれば結果あり。ApiServer.ResultZip）。
    ''' </summary>
    Public Class ShomeiLogic

        ''' <summary>
        ''' 署名送信: 請求ファイルを受け取り、新しい到達番号で請求を記録する（基本ステータス5C02、従ステータス0、処理対象年月は今月）
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="soshinFileName">送信ファイル名</param>
        ''' <param name="soshinFile">送信ファイル</param>
        ''' <param name="soshinKbn">送信区分（1:請求、2:テスト機能、3:接続確認テスト）</param>
        ''' <param name="softVersion">伝送ソフトのバージョン</param>
        ''' <param name="userId">利用者ID</param>
        Public Function ShomeiSoshin(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal soshinFileName As String, ByVal soshinFile As Stream,
                                     ByVal soshinKbn As String, ByVal softVersion As String, ByVal userId As String, ByVal flag As Boolean) As ResultClass.ShomeiSoshinResult
            Dim rslt As ResultClass.ShomeiSoshinResult = LoginError(Of ResultClass.ShomeiSoshinResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.ShomeiSoshinResult

            '到達番号の採番（日付＋連番）
            Dim sClaimFolder As String
            SyncLock GetType(ShomeiLogic)
                Dim iSeq As Integer = 0
                Do
                    iSeq += 1
                    rslt.totatsuNo = DateTime.Now.ToString("yyyyMMdd") & iSeq.ToString("000000")
                    sClaimFolder = ServerPath("claims", rslt.totatsuNo)
                Loop While Directory.Exists(sClaimFolder)
                Directory.CreateDirectory(Path.Combine(sClaimFolder, "soshin"))
            End SyncLock

            Using fs As New FileStream(Path.Combine(sClaimFolder, "soshin", Path.GetFileName(soshinFileName)), FileMode.Create)
                soshinFile.CopyTo(fs)
            End Using
            WriteValues(Path.Combine(sClaimFolder, "claim.txt"), New Dictionary(Of String, String) From {
                {"jigyoshoNo", jigyoshoNo}, {"todofukenNo", todofukenNo}, {"userId", userId},
                {"soshinKbn", soshinKbn}, {"softVersion", softVersion},
                {"soshinFileName", Path.GetFileName(soshinFileName)}, {"soshinDate", DateTime.Now.ToString("yyyyMMddHHmmss")},
                {"shoriTaishoNengetsu", DateTime.Now.ToString("yyyyMM")},
                {"kihonStatusCode", "5C02"}, {"subStatusCode", "0"},
                {"formErrorMessageId", ""}, {"formErrorMessage", ""}, {"torikeshiDate", ""}})
            Return rslt
        End Function

        ''' <summary>
        ''' 署名送信取消: 請求の取消依頼を記録する（取消依頼日時、従ステータス2:受付）
        ''' </summary>
        ''' <param name="totatsuNo">取消す請求の到達番号</param>
        ''' <param name="userId">利用者ID</param>
        Public Function ShomeiSoshinTorikeshi(ByVal totatsuNo As String, ByVal userId As String, ByVal flag As Boolean) As ResultClass.ShomeiSoshinTorikeshiResult
            Dim rslt As ResultClass.ShomeiSoshinTorikeshiResult = LoginError(Of ResultClass.ShomeiSoshinTorikeshiResult)(userId)
            If rslt IsNot Nothing Then Return rslt

            Dim sClaimFile As String = ServerPath("claims", If(totatsuNo, ""), "claim.txt")
            If String.IsNullOrEmpty(totatsuNo) OrElse Not File.Exists(sClaimFile) Then
                Return Failure(Of ResultClass.ShomeiSoshinTorikeshiResult)(MSGID_NO_CLAIM, "取消対象の請求がありません。到達番号 = " & totatsuNo)
            End If
            Dim claim As Dictionary(Of String, String) = ReadValues(sClaimFile)
            claim("torikeshiDate") = DateTime.Now.ToString("yyyyMMddHHmmss")
            claim("subStatusCode") = "2"
            WriteValues(sClaimFile, claim)
            Return New ResultClass.ShomeiSoshinTorikeshiResult
        End Function

        ''' <summary>
        ''' 署名送信ステータス取得: 事業所の請求すべての状態（到達番号順）
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="option1">呼出元はNothingを渡す（絞り込まない）</param>
        ''' <param name="option2">呼出元はNothingを渡す（絞り込まない）</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetShomeiStatus(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal option1 As String, ByVal option2 As String,
                                        ByVal userId As String, ByVal flag As Boolean) As ResultClass.ShomeiStatusResult
            Dim rslt As ResultClass.ShomeiStatusResult = LoginError(Of ResultClass.ShomeiStatusResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.ShomeiStatusResult

            Dim sClaims As String = ServerPath("claims")
            If Not Directory.Exists(sClaims) Then Return rslt
            For Each sFolder As String In Directory.GetDirectories(sClaims).OrderBy(Function(s) s, StringComparer.Ordinal)
                Dim claim As Dictionary(Of String, String) = ReadValues(Path.Combine(sFolder, "claim.txt"))
                If Value(claim, "jigyoshoNo") <> jigyoshoNo Then Continue For
                rslt.seikyuInfoList.Add(New ResultClass.SeikyuInfo With {
                    .totatsuNo = Path.GetFileName(sFolder),
                    .shoriTaishoNengetsu = Value(claim, "shoriTaishoNengetsu"),
                    .kihonStatusCode = Value(claim, "kihonStatusCode"),
                    .subStatusCode = Value(claim, "subStatusCode"),
                    .formErrorMessageId = Value(claim, "formErrorMessageId"),
                    .formErrorMessage = Value(claim, "formErrorMessage")})
            Next
            Return rslt
        End Function

        ''' <summary>
        ''' 署名送信点検結果取得: 請求の点検結果ファイル &lt;到達番号&gt;.zip（tenken\ から作る。無ければNothing）
        ''' </summary>
        ''' <param name="totatsuNo">到達番号</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetShomeiSoshinTenkenKekka(ByVal totatsuNo As String, ByVal userId As String, ByVal flag As Boolean) As ResultClass.ShomeiTenkenResult
            Dim rslt As ResultClass.ShomeiTenkenResult = LoginError(Of ResultClass.ShomeiTenkenResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.ShomeiTenkenResult

            rslt.tenkenKekka = ResultZip(ServerPath("claims", totatsuNo, "tenken"), "")
            If rslt.tenkenKekka IsNot Nothing Then rslt.tenkenKekkaFileName = totatsuNo & ".zip"
            Return rslt
        End Function

        ''' <summary>
        ''' 署名送信取消結果取得: 請求の取消結果ファイル &lt;到達番号&gt;.zip（torikeshi\ から作る。無ければ0件）
        ''' </summary>
        ''' <param name="totatsuNo">到達番号</param>
        ''' <param name="option1">呼出元はNothingを渡す（使わない）</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetShomeiSoshinTorikeshiKekka(ByVal totatsuNo As String, ByVal option1 As String, ByVal userId As String, ByVal flag As Boolean) As ResultClass.ShomeiTorikeshiKekkaResult
            Dim rslt As ResultClass.ShomeiTorikeshiKekkaResult = LoginError(Of ResultClass.ShomeiTorikeshiKekkaResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.ShomeiTorikeshiKekkaResult

            Dim ms As MemoryStream = ResultZip(ServerPath("claims", totatsuNo, "torikeshi"), "")
            If ms IsNot Nothing Then
                rslt.torikeshiKekkaInfoList.Add(New ResultClass.TorikeshiKekkaInfo With {.torikeshiKekka = ms, .torikeshiKekkaFileName = totatsuNo & ".zip"})
            End If
            Return rslt
        End Function

    End Class

    ''' <summary>
    ''' 通知文書（審査・支払の通知）。offices\&lt;事業所番号&gt;\tsuchi\&lt;通知番号&gt;\ が通知1件: kekka.txt（shoriTaishoNengetsu、
    ''' syoriDate ほか）と &lt;種別コード&gt;\&lt;ファイル&gt;。
    ''' </summary>
    Public Class TsuchiBunshoLogic

        ''' <summary>
        ''' 通知文書一覧取得: 事業所の通知のうち、通知番号が fromNo 以上のもの（Nothingならすべて）を番号順に
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="fromNo">通知番号（から）</param>
        ''' <param name="toNo">呼出元はNothingを渡す（使わない）</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetTsuchiBunshoIchiran(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal fromNo As String, ByVal toNo As String,
                                               ByVal userId As String, ByVal flag As Boolean) As ResultClass.TsuchiBunshoListResult
            Dim rslt As ResultClass.TsuchiBunshoListResult = LoginError(Of ResultClass.TsuchiBunshoListResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.TsuchiBunshoListResult

            For Each sFolder As String In Notices(jigyoshoNo)
                Dim sNo As String = Path.GetFileName(sFolder)
                If Not String.IsNullOrEmpty(fromNo) Then
                    '桁をそろえて比べる
                    Dim iLen As Integer = Math.Max(sNo.Length, fromNo.Length)
                    If String.CompareOrdinal(sNo.PadLeft(iLen, "0"c), fromNo.PadLeft(iLen, "0"c)) < 0 Then Continue For
                End If
                rslt.tsuchiBunshoInfoList.Add(New ResultClass.TsuchiBunshoInfo With {
                    .tsuchiBunshoNo = sNo, .shoriTaishoNengetsu = Value(ReadValues(Path.Combine(sFolder, "kekka.txt")), "shoriTaishoNengetsu")})
            Next
            Return rslt
        End Function

        ''' <summary>
        ''' 通知文書ファイルダウンロード: 指定の通知ごとの &lt;通知番号&gt;.zip（ApiServer.ResultZip、ファイルは &lt;処理対象年月&gt;/&lt;種別コード&gt;/ の下）
        ''' を1つにまとめた .kcps（無ければNothing）
        ''' </summary>
        ''' <param name="jigyoshoNo">事業所番号</param>
        ''' <param name="todofukenNo">都道府県番号</param>
        ''' <param name="numbers">通知番号</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetTsuchiBunshoFile(ByVal jigyoshoNo As String, ByVal todofukenNo As String, ByVal numbers As List(Of String),
                                            ByVal userId As String, ByVal flag As Boolean) As ResultClass.TsuchiBunshoFileResult
            Dim rslt As ResultClass.TsuchiBunshoFileResult = LoginError(Of ResultClass.TsuchiBunshoFileResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.TsuchiBunshoFileResult

            Dim folders As List(Of String) = Notices(jigyoshoNo).Where(Function(f) numbers.Contains(Path.GetFileName(f))).ToList()
            If folders.Count = 0 Then Return rslt
            Dim ms As New MemoryStream
            Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                For Each sFolder As String In folders
                    Dim sMonth As String = Value(ReadValues(Path.Combine(sFolder, "kekka.txt")), "shoriTaishoNengetsu")
                    Using es As Stream = zip.CreateEntry(Path.GetFileName(sFolder) & ".zip").Open(), notice As MemoryStream = ResultZip(sFolder, sMonth & "/")
                        notice.CopyTo(es)
                    End Using
                Next
            End Using
            ms.Position = 0
            rslt.tsuchiBunshoFile = ms
            rslt.tsuchiBunshoFileName = jigyoshoNo & ".kcps"
            Return rslt
        End Function

        ' 事業所の通知文書のフォルダ（kekka.txt のあるもの、通知番号順）
        Private Shared Function Notices(ByVal sJigyoshoNo As String) As List(Of String)
            Dim sFolder As String = ServerPath("offices", If(sJigyoshoNo, ""), "tsuchi")
            If String.IsNullOrEmpty(sJigyoshoNo) OrElse Not Directory.Exists(sFolder) Then Return New List(Of String)
            Return Directory.GetDirectories(sFolder).Where(Function(f) File.Exists(Path.Combine(f, "kekka.txt"))).
                OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal).ToList()
        End Function

    End Class

    ''' <summary>
    ''' お知らせ（連絡文書）。users\&lt;利用者ID&gt;\oshirase\&lt;お知らせ番号&gt;\ がお知らせ1件:
    ''' oshirase.txt（title、updateTime=yyyyMMddHHmmss、soshinSakiJigyoshoNo、kidoku=0/1）、naiyo.txt（本文）、
    ''' temp\&lt;ファイル番号&gt;\&lt;ファイル名&gt;（添付）。
    ''' </summary>
    Public Class OshiraseLogic

        ''' <summary>
        ''' お知らせ情報一覧取得: 利用者のお知らせすべて（既読を含む、番号順）
        ''' </summary>
        ''' <param name="option1">呼出元はNothingを渡す（絞り込まない）</param>
        ''' <param name="option2">呼出元はNothingを渡す（絞り込まない）</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetOshiraseJohoIchiran(ByVal option1 As String, ByVal option2 As String, ByVal userId As String, ByVal flag As Boolean) As ResultClass.OshiraseInfoResult
            Dim rslt As ResultClass.OshiraseInfoResult = LoginError(Of ResultClass.OshiraseInfoResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.OshiraseInfoResult

            Dim sFolder As String = ServerPath("users", userId, "oshirase")
            If Not Directory.Exists(sFolder) Then Return rslt
            For Each sOshirase As String In Directory.GetDirectories(sFolder).OrderBy(Function(s) s, StringComparer.Ordinal)
                Dim info As Dictionary(Of String, String) = ReadValues(Path.Combine(sOshirase, "oshirase.txt"))
                Dim sNaiyo As String = Path.Combine(sOshirase, "naiyo.txt")
                Dim oshirase As New ResultClass.OshiraseInfo With {
                    .oshiraseNo = Path.GetFileName(sOshirase),
                    .title = Value(info, "title"),
                    .oshiraseNaiyo = If(File.Exists(sNaiyo), File.ReadAllText(sNaiyo, Text.Encoding.UTF8), ""),
                    .updateTimeForDisplay = DateTime.ParseExact(Value(info, "updateTime"), "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture),
                    .soshinSakiJigyoshoNo = Value(info, "soshinSakiJigyoshoNo"),
                    .kidokuFlag = Value(info, "kidoku") = "1"}
                Dim sTemp As String = Path.Combine(sOshirase, "temp")
                If Directory.Exists(sTemp) Then
                    For Each sFileNo As String In Directory.GetDirectories(sTemp).OrderBy(Function(s) Integer.Parse(Path.GetFileName(s)))
                        For Each sFile As String In FilesIn(sFileNo)
                            oshirase.tempFileInfoList.Add(New ResultClass.TempFileInfo With {
                                .fileNo = Integer.Parse(Path.GetFileName(sFileNo)), .fileName = Path.GetFileName(sFile)})
                        Next
                    Next
                End If
                rslt.oshiraseInfoList.Add(oshirase)
            Next
            Return rslt
        End Function

        ''' <summary>
        ''' お知らせ添付ファイルダウンロード（無ければNothing）
        ''' </summary>
        ''' <param name="oshiraseNo">お知らせ番号</param>
        ''' <param name="fileNo">ファイル番号</param>
        ''' <param name="userId">利用者ID</param>
        Public Function GetOshiraseTempFile(ByVal oshiraseNo As String, ByVal fileNo As Integer, ByVal userId As String, ByVal flag As Boolean) As ResultClass.OshiraseTempFileResult
            Dim rslt As ResultClass.OshiraseTempFileResult = LoginError(Of ResultClass.OshiraseTempFileResult)(userId)
            If rslt IsNot Nothing Then Return rslt
            rslt = New ResultClass.OshiraseTempFileResult

            Dim files As String() = FilesIn(ServerPath("users", userId, "oshirase", oshiraseNo, "temp", fileNo.ToString()))
            If files.Length > 0 Then rslt.tempFile = FileStreamOf(files(0))
            Return rslt
        End Function

        ''' <summary>
        ''' お知らせ既読情報更新: 利用者のお知らせを既読にする（無い番号は何もしない）
        ''' </summary>
        ''' <param name="numbers">お知らせ番号</param>
        ''' <param name="userId">利用者ID</param>
        Public Function UpdateOshiraseKidokuJoho(ByVal numbers As List(Of String), ByVal userId As String, ByVal flag As Boolean) As ResultClass.OshiraseKidokuResult
            Dim rslt As ResultClass.OshiraseKidokuResult = LoginError(Of ResultClass.OshiraseKidokuResult)(userId)
            If rslt IsNot Nothing Then Return rslt

            For Each sNo As String In numbers
                Dim sFile As String = ServerPath("users", userId, "oshirase", sNo, "oshirase.txt")
                If Not File.Exists(sFile) Then Continue For
                Dim info As Dictionary(Of String, String) = ReadValues(sFile)
                info("kidoku") = "1"
                WriteValues(sFile, info)
            Next
            Return New ResultClass.OshiraseKidokuResult
        End Function

    End Class

    ''' <summary>
    ''' 復号。代替の .kcps は暗号化しない入れ物で、出力するファイルをそのまま入れたzip。サーバは使わない。
    ''' </summary>
    Public Class DecodeLogic

        ''' <summary>
        ''' 復号: .kcps の中のファイルを出力フォルダへ書く（フォルダの階層は持たない）
        ''' </summary>
        ''' <param name="encrypted">.kcps の中身</param>
        ''' <param name="outputFolder">出力フォルダ</param>
        Public Function CallDecodeTool(ByVal encrypted As Stream, ByVal outputFolder As String) As ResultClass.FukugoResult
            Try
                Directory.CreateDirectory(outputFolder)
                Using zip As New ZipArchive(encrypted, ZipArchiveMode.Read, True)
                    For Each entry As ZipArchiveEntry In zip.Entries
                        If String.IsNullOrEmpty(entry.Name) Then Continue For
                        Using es As Stream = entry.Open(), fs As New FileStream(Path.Combine(outputFolder, entry.Name), FileMode.Create)
                            es.CopyTo(fs)
                        End Using
                    Next
                End Using
            Catch ex As InvalidDataException
                Return Failure(Of ResultClass.FukugoResult)(MSGID_DECODE, "復号できないファイルです。" & ex.Message)
            End Try
            Return New ResultClass.FukugoResult
        End Function

    End Class

End Namespace
