Imports System.IO
Imports Xunit

Public Class ManualDaoTests

    <Fact>
    Public Sub ManualOpen_with_a_missing_pdf_gives_EC6011()
        Using layout As New TestLayout
            Dim result = New KDS_DL_MANUAL.ManualDao().ManualOpen(Path.Combine(layout.WorkFolder, "none.pdf"), 3)
            Assert.False(result.Result)
            Assert.Equal("EC6011", result.ErrorCode)
        End Using
    End Sub

End Class
