Imports System.IO
Imports Xunit

Public Class ManualDaoTests

    <Fact>
    Public Sub ManualOpen_starts_the_reader_at_the_page()
        Using layout As New TestLayout
            ' The file name contains a space, so the launch record checks that the path reaches
            ' the reader unchanged.
            Dim pdf = Path.Combine(layout.WorkFolder, "マニュアル 1.pdf")
            File.WriteAllText(pdf, "%PDF-1.4")

            Dim result = New KDS_DL_MANUAL.ManualDao().ManualOpen(pdf, 3)

            Assert.True(result.Result, result.ErrorMessage)
            ' Opened gives the recorded launch as program, path and page separated by tabs.
            Assert.Equal("AcroRd32" & vbTab & pdf & vbTab & "3", layout.Opened())
        End Using
    End Sub

    <Fact>
    Public Sub ManualOpen_with_a_missing_pdf_gives_EC6011()
        Using layout As New TestLayout
            Dim result = New KDS_DL_MANUAL.ManualDao().ManualOpen(Path.Combine(layout.WorkFolder, "none.pdf"), 3)
            Assert.False(result.Result)
            Assert.Equal("EC6011", result.ErrorCode)
        End Using
    End Sub

End Class
