Imports System.IO
Imports System.IO.Compression
Imports Xunit

Public Class ArchiveDaoTests

    <Fact>
    Public Sub Packzip_then_UnzipList_and_Unzip_give_back_the_folder()
        Using layout As New TestLayout
            Dim src = Path.Combine(layout.WorkFolder, "src")
            ' The nested sub folder makes the round trip cover an entry below the top level as
            ' well as one at it.
            Directory.CreateDirectory(Path.Combine(src, "sub"))
            File.WriteAllText(Path.Combine(src, "a.txt"), "alpha")
            File.WriteAllText(Path.Combine(src, "sub", "b.txt"), "bravo")
            Dim zipPath = Path.Combine(layout.WorkFolder, "out.zip")
            Dim dao As New DALVERO.ArchiveDao

            Assert.True(dao.Packzip(src, zipPath).Result)
            Assert.True(dao.ZipArchiveCheck(zipPath).Result)

            Dim names As New List(Of String)
            Assert.True(dao.UnzipList(zipPath, names).Result)
            Assert.Contains("a.txt", names)
            ' Entry names are relative to the packed folder and use / even for the nested file, so
            ' b.txt is listed as sub/b.txt.
            Assert.Contains("sub/b.txt", names)

            Dim dest = Path.Combine(layout.WorkFolder, "dest")
            ' dest is not created first, so Unzip has to make the target folder itself before
            ' writing a.txt and sub/b.txt.
            Dim result As KDS_DL_RESULTINFO.DataSourceResultInfoEntity = dao.Unzip(zipPath, dest)
            Assert.True(result.Result)
            Assert.Equal("alpha", File.ReadAllText(Path.Combine(dest, "a.txt")))
            Assert.Equal("bravo", File.ReadAllText(Path.Combine(dest, "sub", "b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ZipArchiveCheck_is_false_for_a_file_that_is_no_zip()
        Using layout As New TestLayout
            Dim notZip = Path.Combine(layout.WorkFolder, "plain.zip")
            ' The .zip name alone does not make it an archive: the check goes by the content,
            ' which here is plain text.
            File.WriteAllText(notZip, "this is not an archive")
            Dim result = New DALVERO.ArchiveDao().ZipArchiveCheck(notZip)
            Assert.False(result.Result)
            ' An empty ErrorCode shows that a non-archive counts as a plain negative answer, not
            ' as a failure with a code.
            Assert.Equal("", result.ErrorCode)
        End Using
    End Sub

    <Fact>
    Public Sub Unzip_refuses_an_entry_outside_the_target_and_writes_nothing()
        Using layout As New TestLayout
            Dim zipPath = Path.Combine(layout.WorkFolder, "evil.zip")
            ' The archive is built by hand because it needs an entry named ../evil.txt, which
            ' would resolve to WorkFolder/evil.txt if extracted into dest.
            Using archive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
                Using w As New StreamWriter(archive.CreateEntry("good.txt").Open())
                    w.Write("good")
                End Using
                Using w As New StreamWriter(archive.CreateEntry("../evil.txt").Open())
                    w.Write("evil")
                End Using
            End Using
            Dim dest = Path.Combine(layout.WorkFolder, "dest")
            ' dest exists and is empty, so Assert.Empty below proves that even good.txt, the entry
            ' placed before the bad one, was not written.
            Directory.CreateDirectory(dest)

            Dim result = New DALVERO.ArchiveDao().Unzip(zipPath, dest)

            Assert.False(result.Result)
            ' The refusal is reported through the result with EC9915 rather than by an exception.
            Assert.Equal("EC9915", result.ErrorCode)
            Assert.Empty(Directory.GetFileSystemEntries(dest))
            Assert.False(File.Exists(Path.Combine(layout.WorkFolder, "evil.txt")))
            ' Assert.Single requires exactly one new log file since the layout began, read in
            ' IniEncoding, and it must name the refused entry.
            Assert.Contains("evil.txt", File.ReadAllText(Assert.Single(layout.NewLogs()), KDS_DL_COMMON.CommonManager.IniEncoding))
        End Using
    End Sub

End Class
