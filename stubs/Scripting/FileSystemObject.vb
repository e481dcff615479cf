Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Scripting.FileSystemObject（Windows Script Runtime の COM オブジェクト）の代替（stand-in: ここに COM は無い）。
''' Mono の CreateObject("Scripting.FileSystemObject") は、ProgId 属性か完全名がその名前に合うクラスを、呼出元と
''' プログラムのフォルダのアセンブリから探して作る。呼ばれているメンバーだけを持つ:
''' FileExists、DeleteFile（005 FDZ10000）、CopyFolder、DeleteFolder（005 MDZ00000.ArchivePackFolder）。
''' パスは Windows の形（\ 区切り）のまま受け、MONO_IOMAP=all の下で System.IO に渡す。
''' </summary>
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return File.Exists(FileSpec)
    End Function

    Public Sub DeleteFile(ByVal FileSpec As String)
        ' A missing file passes silently here, while the real DeleteFile raises a file-not-found
        ' error; wildcards are not expanded.
        File.Delete(FileSpec)
    End Sub

    ''' <summary>
    ''' フォルダを中身ごとコピーする。コピー先が \ で終わるときはその中に同じ名前で、そうでなければその名前でコピーする。
    ''' コピー先がコピー元そのものなら、写すものは無い。
    ''' </summary>
    Public Sub CopyFolder(ByVal Source As String, ByVal Destination As String, ByVal OverWriteFiles As Boolean)
        Dim sSource As String = Source.TrimEnd("\"c, "/"c)
        Dim sDest As String = Destination
        If sDest.EndsWith("\") OrElse sDest.EndsWith("/") Then
            sDest = sDest & Path.GetFileName(sSource.Replace("\", "/"))
        End If
        If Not Directory.Exists(sSource) Then Throw New DirectoryNotFoundException(Source)
        If FullPath(sSource) = FullPath(sDest) Then Return
        Copy(sSource, sDest, OverWriteFiles)
    End Sub

    Public Sub DeleteFolder(ByVal FolderSpec As String, ByVal Force As Boolean)
        ' Force is ignored here; the real DeleteFolder uses it to remove read-only folders.
        Directory.Delete(FolderSpec.TrimEnd("\"c, "/"c), True)
    End Sub

    Private Shared Sub Copy(ByVal sSource As String, ByVal sDest As String, ByVal bOverWrite As Boolean)
        Directory.CreateDirectory(sDest)
        For Each sFile In Directory.GetFiles(sSource)
            File.Copy(sFile, Path.Combine(sDest, Path.GetFileName(sFile)), bOverWrite)
        Next
        For Each sDir In Directory.GetDirectories(sSource)
            Copy(sDir, Path.Combine(sDest, Path.GetFileName(sDir)), bOverWrite)
        Next
    End Sub

    Private Shared Function FullPath(ByVal sPath As String) As String
        Return Path.GetFullPath(sPath.Replace("\", "/")).TrimEnd("/"c)
    End Function

End Class
