''' <summary>
''' On load, shows three shared values: the model, the destination looked up in DestinationName by
''' DestinationCountry as an index, and the FT-CD monitor switch as Enabled or Disabled.
''' </summary>
Public Class frm_ModelInformation

    '　仕向け地名称（DESTINATION_COUNTRYの順）
    Private ReadOnly DestinationName() As String = {"MC-U100 ""DC2"" USA", "MC-U200 EU", "MC-U300 JP", _
                                                    "MC-U400 CN", "MC-U500 C4000 USA", "MC-U600 C4000 JPN"}

    Private Sub frm_ModelInformation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'モデル
        If ModelType = MODEL_CODE.MODEL_C4000 Then
            ' Other models leave this label's text unchanged.
            Label_ModelValue.Text = "C-4000"
        End If
        '仕向け地
        Label_DestinationValue.Text = DestinationName(DestinationCountry)
        'FT-CDモニタースイッチ
        Label_FTCDValue.Text = IIf(ftcdMonitor = FT_CD_CTR.FT_CD_ENABLE, "Enabled", "Disabled")

    End Sub

End Class
