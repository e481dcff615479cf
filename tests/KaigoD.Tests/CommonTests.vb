Imports System.IO
Imports KDS_DL_COMMON
Imports Xunit

Public Class CommonTests

    <Fact>
    Public Sub UserKindGet_tells_the_kind_from_the_user_id()
        Dim cm As New CommonManager
        ' The kind follows the id's leading letters: KJ, HD and a lone leading J each give a kind,
        ' while K alone or an empty id gives NONE rather than an error.
        Assert.Equal(CommonManager.UserKind.IJIGYOSYOUSER, cm.UserKindGet("KJ0112345678"))
        Assert.Equal(CommonManager.UserKind.DAIRININUSER, cm.UserKindGet("HD0112345678"))
        Assert.Equal(CommonManager.UserKind.ISDNJIGYOSYOUSER, cm.UserKindGet("J0112345678"))
        Assert.Equal(CommonManager.UserKind.NONE, cm.UserKindGet("K"))
        Assert.Equal(CommonManager.UserKind.NONE, cm.UserKindGet(""))
    End Sub

    <Fact>
    Public Sub XorBack_gives_back_a_stored_password()
        ' "pass1" with the key "67256321", byte by byte, as stored in config\<user> PASS
        Assert.Equal("pass1", New CommonManager().XorBack("4656414607", "67256321"))
    End Sub

    <Fact>
    Public Sub GFNC_GET_DENSONUMBER_gives_a_new_number_each_time()
        Using layout As New TestLayout
            Dim fnc As New CommonInternetFunc
            ' Two calls straight after each other must differ, so each call moves the number on.
            Dim first = fnc.GFNC_GET_DENSONUMBER()
            Dim second = fnc.GFNC_GET_DENSONUMBER()
            Assert.NotEqual(first, second)
            ' Only the second number's length and prefix are checked; the first is used only for
            ' the inequality.
            Assert.Equal(CommonGlobalObject.ACCEPT_NO_LENGH, second.Length)
            Assert.StartsWith(CommonGlobalObject.ACCEPT_NO_INIT4, second)
        End Using
    End Sub

    <Fact>
    Public Sub Stored_dates_are_shown_formatted_and_an_empty_dkn_date_shows_nothing()
        Dim cm As New CommonManager
        ' A 14-digit yyyyMMddHHmmss stamp gets slashes, a space and colons, a yyyyMM value becomes
        ' yyyy/MM, and the stored "0" shows as an empty string.
        Assert.Equal("2026/12/01 09:30:00", cm.FormatDate("20261201093000"))
        Assert.Equal("", cm.FormatDate("0"))
        Assert.Equal("2026/11", cm.FormatYM("202611"))
        ' SystemDateEdit is checked only for its 14-character length, the same length as the
        ' stamps FormatDate takes.
        Assert.Equal(14, cm.SystemDateEdit().Length)
    End Sub

    <Fact>
    Public Sub The_debug_log_is_written_only_when_DEBUGLOG_is_on()
        Using layout As New TestLayout
            Dim logFile = Path.Combine(layout.LogFolder, "Debug" & DateTime.Now.ToString("yyyyMMdd") & ".log")
            Dim log As New KDS_DL_COMMONLOG.CommonLogManager
            Try
                ' Gb_DebugLog is a shared global, so the Finally block turns it off again to keep
                ' other tests from logging.
                CommonGlobalObject.Gb_DebugLog = False
                log.OutputDebugLog("off")
                ' The day's file may already hold earlier lines, so the check is only that "off"
                ' never reached it.
                Assert.False(File.Exists(logFile) AndAlso File.ReadAllText(logFile).Contains("off"))
                CommonGlobalObject.Gb_DebugLog = True
                ' With a title, an argument array and a result object, the line reads 〔title〕, a
                ' full-width space, the arguments joined by commas, → and property=value, as
                ' asserted below.
                log.OutputDebugLog("API", {"a", "b"}, New With {.result = "Success"})
                Assert.Contains("〔API〕　a,b → result=Success", File.ReadAllText(logFile, CommonManager.IniEncoding))
            Finally
                CommonGlobalObject.Gb_DebugLog = False
                ' The day's debug log is removed so later runs start without this test's lines.
                File.Delete(logFile)
            End Try
        End Using
    End Sub

End Class
