
''' <summary>
''' Creates the forms without a device and checks that their resources load and what the version and
''' model windows show from shared values.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub EveryForm_LoadsItsResources()
        ' frm_Main is left undisposed: its Disposed handler writes the proxy setting that only its Load reads.
        Assert.Equal("C-4000 not connected", New frm_Main().Status_USB.Text)
        Dim forms As Form() = {New frm_ProxySetting, New frm_Update1, New frm_Update2,
                               New frm_Update3, New frm_Update4, New frm_VersionInfor, New frm_ModelInformation}
        For Each f As Form In forms
            ' A non-empty title shows that the form's resources loaded.
            Assert.NotEqual("", f.Text)
            f.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub VersionInfor_ShowsTitleAndVersion()
        ' The version window shows this as Ver1.02.03.
        AppVersion = "1.02.03"
        Using f As New frm_VersionInfor
            f.Show()
            Assert.Equal("C-4000 Utility", f.Label_Title.Text)
            Assert.Equal("Ver1.02.03", f.Label_Version.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ModelInformation_ShowsModelDestinationAndSwitch()
        ' Load reads these globals and Show runs Load; COUNTRY_JAPAN picks MC-U300 JP and
        ' FT_CD_ENABLE shows Enabled.
        ModelType = MODEL_CODE.MODEL_C4000
        DestinationCountry = DESTINATION_COUNTRY.COUNTRY_JAPAN
        ftcdMonitor = FT_CD_CTR.FT_CD_ENABLE
        Using f As New frm_ModelInformation
            f.Show()
            Assert.Equal("C-4000", f.Label_ModelValue.Text)
            Assert.Equal("MC-U300 JP", f.Label_DestinationValue.Text)
            Assert.Equal("Enabled", f.Label_FTCDValue.Text)
        End Using
    End Sub

End Class
