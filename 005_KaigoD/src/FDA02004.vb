''' <summary>
''' On load, displays in webDensoCheckInfo the path given through TransmitInfo_Path, which must be
''' set before the form is shown.
''' </summary>
Public Class FDA02004

    Private _TransmitInfo_Path As String = ""

    WriteOnly Property TransmitInfo_Path As String
        Set(value As String)
            _TransmitInfo_Path = value
        End Set
    End Property

    Private Sub FDA02004_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Navigation happens only here, so setting the path after load does not change the page.
        webDensoCheckInfo.Navigate(_TransmitInfo_Path)

    End Sub

End Class
