Imports Xunit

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
    Public Sub A_missing_KDS_Config_ini_gives_EC9901()
        Using layout As New TestLayout
            Dim dao As New KDS_DL_SUPPORT.SupportDao
            Dim serial = dao.SerialNoGet()
            Assert.False(serial.Result)
            Assert.Equal("EC9901", serial.ErrorCode)
            Assert.Equal("EC9901", dao.SerialNoSet("1").ErrorCode)
        End Using
    End Sub

End Class
