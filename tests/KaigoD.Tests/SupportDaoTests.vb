Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Tests SupportDao against settings files that each test writes into Common. The serial number is
''' stored with SerialNoSet and read back with SerialNoGet through KDS_Config.ini. SupportInfoGet
''' gathers the serial, contacts, OS, browser and version fields. A missing KDS_Config.ini makes
''' both serial calls fail with EC9901.
''' </summary>
Public Class SupportDaoTests

    <Fact>
    Public Sub SerialNoSet_then_SerialNoGet_returns_the_number_through_KDS_Config_ini()
        Using layout As New TestLayout
            layout.WriteFile(layout.Common("KDS_Config.ini"), "[CONFIG]" & vbCrLf & "Other=1" & vbCrLf)
            Dim dao As New KDS_DL_SUPPORT.SupportDao

            Assert.True(dao.SerialNoSet("K123-4567-89").Result)
            Dim serial = dao.SerialNoGet()

            Assert.True(serial.Result)
            Assert.Equal("K123-4567-89", serial.SerialNo)
            Assert.Equal("1", New KDS_DL_COMMON.CommonManager().ProfileGet("config", "other", "", layout.Common("KDS_Config.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub SupportInfoGet_fills_every_field()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini")
            ' SupportInfoGet takes the serial number from the key SerialNoV9.
            layout.WriteFile(layout.Common("KDS_Config.ini"), "[CONFIG]" & vbCrLf & "SerialNoV9=K123-4567-89" & vbCrLf)
            layout.WriteFile(layout.Common("KDS_Browser.ini"), "[Browser]" & vbCrLf & "Browser=STUB" & vbCrLf)
            layout.WriteFile(layout.Common("KDS_BrowserConfig.ini"), "[CodeName]" & vbCrLf & "STUB=StubBrowser" & vbCrLf)
            ' This replaces the bare [OPTION] Kaigo_D.ini that TestLayout wrote.
            layout.WriteFile(Path.Combine(Application.StartupPath, "Kaigo_D.ini"), "[OPTION]" & vbCrLf & "VENDOR=true" & vbCrLf)

            Dim info = New KDS_DL_SUPPORT.SupportDao().SupportInfoGet()

            Assert.True(info.Result, info.ErrorMessage)
            Assert.Equal("", info.ErrorCode)
            Assert.Equal("K123-4567-89", info.SerialNo)
            ' These contact values are the ones in the shipped KDS_Constant.ini.
            Assert.Equal({"000-0000-0000", "000-0000-0000", "helpdesk@example.com", "http://127.0.0.1:8080/soft/index.html", "http://127.0.0.1:8080/master/index.html"},
                         {info.Tel, info.Fax, info.Email, info.SoftwareHPAdress, info.MasterHPAdress})
            ' this machine's OS name and kernel release, through the WMI stand-in
            Assert.Contains("PRETTY_NAME=""" & info.OS & """", File.ReadAllLines("/etc/os-release"))
            ' ServicePack begins with this machine's kernel release, for example "6.1.0-18-amd64".
            Assert.StartsWith(File.ReadAllText("/proc/sys/kernel/osrelease").Trim(), info.ServicePack)
            ' The browser name comes from KDS_BrowserConfig.ini and its version follows as
            ' "(Ver.x.x.x.x)".
            Assert.Equal("StubBrowser(Ver.1.2.3.0)", info.BrowserInfo)
            Assert.Matches("^\d+\.\d+\.\d+$", info.Kaigo_D_Version)
            Assert.Matches("^\d+\.\d+\.\d+$", info.Kaigo_L_Version)
            ' The API version is three groups of at least two digits, then "-1", for example
            ' "01.02.03-1".
            Assert.Matches("^\d\d+\.\d\d+\.\d\d+-1$", info.Kaigo_D_Version_API)
        End Using
    End Sub

    <Fact>
    Public Sub A_missing_KDS_Config_ini_gives_EC9901()
        ' Nothing is written into Common, so KDS_Config.ini is absent.
        Using layout As New TestLayout
            Dim dao As New KDS_DL_SUPPORT.SupportDao
            Dim serial = dao.SerialNoGet()
            Assert.False(serial.Result)
            Assert.Equal("EC9901", serial.ErrorCode)
            ' SerialNoSet fails with the same code instead of creating the file.
            Assert.Equal("EC9901", dao.SerialNoSet("1").ErrorCode)
        End Using
    End Sub

End Class
