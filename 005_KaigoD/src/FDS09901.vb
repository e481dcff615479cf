''' <summary>
''' 印刷中の表示（FDA01001 と FDZ10000 が印刷の間だけ表示し、印刷のスレッドが印刷を終えて閉じる）
''' </summary>
Public Class FDS09901

    ''' <summary>
    ''' 印刷のスレッドは表示より先に印刷を終えることがある。ウィンドウを作っておけば、スレッドからの Close は
    ''' BeginInvoke で表示の後に届く（ウィンドウが無いと InvokeRequired が False になり、表示の前に破棄される）。
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        CreateHandle()
    End Sub

    ''' <summary>
    ''' Mono は閉じたダイアログのウィンドウを破棄する。次の印刷のスレッドのために作り直しておく。
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        ShowDialog = MyBase.ShowDialog()
        CreateHandle()
    End Function

End Class
