''' <summary>
''' Reads the default Windows printer name from the profile "windows"/"device" entry through
''' GetProfileStringA. It also declares ReportPrinter.dll entry points for printing from an XML and
''' CSV pair or from an XCP file. PCPP01_GetPrinter reports failure through its ByRef error code and
''' message instead of throwing.
''' </summary>
Module PCPP01

    Declare Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" _
                  (ByVal lpAppName As String, _
                   ByVal lpKeyName As String, _
                   ByVal lpDefault As String, _
                   ByVal lpReturnedString As String, _
                   ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Cdecl is set through DllImport. ErrCode is ByRef and ErrMessage is a StringBuilder, so the
    ''' DLL can hand back both a code and a text.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("ReportPrinter.dll", EntryPoint:="ReportPrint", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Public Function ReportPrint(ByVal XMLFile As String, ByVal CsvFile As String, ByVal PrintMode As Integer, ByVal PrintName As String, ByRef ErrCode As Integer, ByVal ErrMessage As System.Text.StringBuilder) As Integer
    End Function

    Declare Function ReportPrintXcp Lib "ReportPrinter.dll" (ByVal XCPFile As String, ByVal PrintMode As Integer, ByVal PrinterName As String, ByRef ErrCode As Integer, ByVal ErrMessage As System.Text.StringBuilder) As Integer

    Public Function PCPP01_GetPrinter(ByRef lngErrCD As Integer, ByRef strErrMsg As String) As String
        On Error GoTo Errors
        Dim lngBufferSize As Integer = 50
        Dim strNameBuffer As String = New String(Chr(0), lngBufferSize)   '確保するバッファの塊

        Dim intStartPos As Short
        Dim strAppName, strKeyName, strDefault As String
        strAppName = "windows"
        strKeyName = "device"
        strDefault = "未定義"

        GetProfileString(strAppName, strKeyName, strDefault, strNameBuffer, lngBufferSize)
        intStartPos = InStr(strNameBuffer, ",")
        ' The name is the text before the first comma in the 50-character buffer. With no comma,
        ' for example when the default "未定義" comes back, InStr gives 0 and Left raises an error.
        ' The handler then returns "" with that error's number and description.
        PCPP01_GetPrinter = Left(strNameBuffer, intStartPos - 1)
        lngErrCD = 0
        strErrMsg = ""
        Exit Function
Errors:
        lngErrCD = Err.Number
        strErrMsg = Err.Description
        PCPP01_GetPrinter = ""
    End Function

End Module
