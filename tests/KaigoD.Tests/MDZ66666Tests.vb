Imports System.IO
Imports System.IO.Compression
Imports Xunit

Public Class MDZ66666Tests

    ' A zip of (entry name, text) pairs.
    Private Shared Sub MakeZip(ByVal sPath As String, ByVal ParamArray entries() As String)
        Using zip = ZipFile.Open(sPath, ZipArchiveMode.Create)
            ' Arguments alternate entry name and entry text, hence the step of 2.
            For i = 0 To entries.Length - 1 Step 2
                Using w As New StreamWriter(zip.CreateEntry(entries(i)).Open())
                    w.Write(entries(i + 1))
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ZipCheck_lists_the_entries_and_a_pdf_wins_over_an_xcp()
        Using layout As New TestLayout
            Dim sZip = Path.Combine(layout.WorkFolder, "attach.zip")
            ' The xcp comes first in the archive, yet the pdf decides the extension.
            MakeZip(sZip, "a.xcp", "x", "b.PDF", "p")
            Dim names As New List(Of String)
            Dim sExt As String = Nothing

            Assert.True(OBDARIX.MDZ66666.ZipCheck(sZip, names, sExt))

            Assert.Equal({"a.xcp", "b.PDF"}, names)
            ' The extension keeps the entry's own case, ".PDF".
            Assert.Equal(".PDF", sExt)
        End Using
    End Sub

    <Fact>
    Public Sub ZipUnzip_unpacks_into_the_given_folder_and_removes_the_archive()
        Using layout As New TestLayout
            Dim sZip = Path.Combine(layout.WorkFolder, "attach.zip")
            MakeZip(sZip, "a.pdf", "p")

            ' The target folder does not exist beforehand, and the archive is gone afterward with
            ' nothing unpacked beside it.
            Assert.True(OBDARIX.MDZ66666.ZipUnzip(sZip, Path.Combine(layout.WorkFolder, "elsewhere")))

            Assert.Equal("p", File.ReadAllText(Path.Combine(layout.WorkFolder, "elsewhere", "a.pdf")))
            Assert.False(File.Exists(sZip))
            Assert.False(File.Exists(Path.Combine(layout.WorkFolder, "a.pdf")))
        End Using
    End Sub

End Class
