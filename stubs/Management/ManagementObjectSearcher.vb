''' <summary>
''' WMI（System.Management）の代替（stand-in: Mono の System.Management は NotImplementedException を投げる）。
''' 呼ばれているメンバーだけを持つ: New ManagementObjectSearcher(query)、Get()、For Each、obj("プロパティ名")、Dispose()。
''' 答えられるのは Win32_OperatingSystem の Caption、Version、CSDVersion で、このマシンから取る:
''' Caption は /etc/os-release の PRETTY_NAME、Version はカーネルのリリース（/proc/sys/kernel/osrelease）、
''' CSDVersion（サービスパック）は Linux に無いので Nothing（Windows でもサービスパックが無いときは Null）。
''' </summary>
Public Class ManagementObjectSearcher
    Implements IDisposable

    Private ReadOnly sQuery As String

    Public Sub New(ByVal queryString As String)
        sQuery = queryString
    End Sub

    ''' <summary>
    ''' 問合せ（Select * From クラス名）を実行する
    ''' </summary>
    Public Function [Get]() As ManagementObjectCollection
        Dim m = Text.RegularExpressions.Regex.Match(sQuery, "\bfrom\s+(\w+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Real System.Management runs a WMI query for any class, but this stub throws
        ' NotSupportedException for every class other than Win32_OperatingSystem.
        If Not m.Success OrElse Not String.Equals(m.Groups(1).Value, "Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then
            Throw New NotSupportedException("The WMI stand-in answers only Win32_OperatingSystem: " & sQuery)
        End If
        Dim os As New ManagementBaseObject
        os.Properties("Caption") = OsRelease("PRETTY_NAME")
        os.Properties("Version") = IO.File.ReadAllText("/proc/sys/kernel/osrelease").Trim()
        os.Properties("CSDVersion") = Nothing
        Return New ManagementObjectCollection(New List(Of ManagementBaseObject) From {os})
    End Function

    ' /etc/os-release の値（KEY=値、値は引用符で囲まれることがある）
    Private Shared Function OsRelease(ByVal sKey As String) As String
        For Each sLine As String In IO.File.ReadAllLines("/etc/os-release")
            If sLine.StartsWith(sKey & "=") Then
                Return sLine.Substring(sKey.Length + 1).Trim(""""c, "'"c)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>WMI の接続は持たないので、解放するものは無い</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>
''' 問合せの結果（For Each で ManagementBaseObject を返す）
''' </summary>
Public Class ManagementObjectCollection
    Implements IEnumerable, IDisposable

    Private ReadOnly objects As List(Of ManagementBaseObject)

    Friend Sub New(ByVal found As List(Of ManagementBaseObject))
        objects = found
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return objects.GetEnumerator()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>
''' WMI のオブジェクト1件（obj("プロパティ名") で値を返す）
''' </summary>
Public Class ManagementBaseObject

    Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            ' An unknown property name throws KeyNotFoundException here, whereas System.Management
            ' throws ManagementException.
            Return Properties(propertyName)
        End Get
    End Property

End Class
