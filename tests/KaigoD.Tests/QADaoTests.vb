Imports Xunit

''' <summary>
''' Tests QADao.QAOpen with the settings files it needs laid out in Common. Numbers 1 and 2 open
''' different help pages, and the launched command is checked as "program&lt;TAB&gt;URL" from the
''' record file. A missing browser settings file instead gives an error code, and each of the two
''' files has its own code.
''' </summary>
Public Class QADaoTests

    <Fact>
    Public Sub QAOpen_1_opens_KaigoHelpURL_FAQD_in_the_browser_the_ini_files_name()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini")
            ' Browser=STUB is looked up under [CodeName] in KDS_BrowserConfig.ini, so the launch
            ' is recorded with the program name StubBrowser.
            layout.WriteFile(layout.Common("KDS_Browser.ini"), "[Browser]" & vbCrLf & "Browser=STUB" & vbCrLf)
            layout.WriteFile(layout.Common("KDS_BrowserConfig.ini"), "[CodeName]" & vbCrLf & "STUB=StubBrowser" & vbCrLf)

            Dim result = New KDS_DL_QA.QADao().QAOpen(1)

            Assert.True(result.Result, result.ErrorMessage)
            ' Opened waits up to 30 seconds, because the record is written by a separate process.
            Assert.Equal("StubBrowser" & vbTab & "http://127.0.0.1:8080/help/faq_d.html", layout.Opened())
        End Using
    End Sub

    <Fact>
    Public Sub QAOpen_2_opens_KaigoHelpURL_FAQL_with_the_default_browser()
        Using layout As New TestLayout
            ' With the shipped browser files the URL goes to xdg-open, which TestLayout put first
            ' on PATH.
            layout.Ship("KDS_Constant.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")

            Dim result = New KDS_DL_QA.QADao().QAOpen(2)

            Assert.True(result.Result, result.ErrorMessage)
            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/faq_l.html", layout.Opened())
        End Using
    End Sub

    <Fact>
    Public Sub A_missing_KDS_Browser_ini_gives_EC0005()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini", "KDS_BrowserConfig.ini")
            Dim result = New KDS_DL_QA.QADao().QAOpen(1)
            Assert.False(result.Result)
            Assert.Equal("EC0005", result.ErrorCode)
        End Using
    End Sub

    <Fact>
    Public Sub A_missing_KDS_BrowserConfig_ini_gives_EC0006()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini", "KDS_Browser.ini")
            Dim result = New KDS_DL_QA.QADao().QAOpen(1)
            Assert.False(result.Result)
            Assert.Equal("EC0006", result.ErrorCode)
        End Using
    End Sub

End Class
