' Fills the update screen when it opens. It reads the firmware version from the device with the
' "FV" command, clears the update flags of the firmware, manual and utility entries in the shared
' UpdateInfor table, and greys out any entry whose version is empty. The proxy button opens a
' proxy dialog pre-filled from the stored proxy settings.
Option Compare Text

Public Class frm_Update1
    Private Sub frm_Update1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If the command fails, BeforeVersion keeps its earlier value. Otherwise it is built from
        ' characters 0–1, 8–9 and 16–17 of the response with nulls removed, so that text must be
        ' at least 18 characters long.
        With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
            '-- バージョン情報を取得 --
            If USBCtr.CommandCtr_String("FV", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL) = 0 Then
                '-- ヌル文字削除 --
                ResString = USBCtr.Binary2String(Response).Replace(vbNullChar, "")
                '-- 変更前FWバージョン --
                .BeforeVersion = ResString.Substring(0, 2) & "-" & ResString.Substring(8, 2) & "-" & ResString.Substring(16, 2)
            End If
            '-- 更新要否初期化 --
            .Update = UPDATE_INF.UPDATE_FALSE
            .UpdateReq = UPDATE_INF.UPDATE_FALSE
            '-- 画面コントロール --
            'バージョン
            Label_VerFW.Text = .BeforeVersion
        End With

        With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
            '-- 更新要否初期化 --
            .Update = UPDATE_INF.UPDATE_FALSE
            .UpdateReq = UPDATE_INF.UPDATE_FALSE

            '-- 画面コントロール --
            '項目 
            Label_ItemManual.Text = My.Resources.MyResources.ReString_C4000Manual
            'バージョン
            Label_VerManual.Text = .BeforeVersion
            ' An empty version greys out both labels for this entry.
            If .BeforeVersion = "" Then
                Label_ItemManual.Enabled = False
                Label_VerManual.Enabled = False
            End If
        End With

        With UpdateInfor(UPDATE_ITEM.ITEM_UTILITY)
            '-- 更新要否初期化 --
            .Update = UPDATE_INF.UPDATE_FALSE
            .UpdateReq = UPDATE_INF.UPDATE_FALSE

            '-- 画面コントロール --
            '項目
            Label_ItemUtility.Text = My.Resources.MyResources.ReString_C4000Title
            'バージョン
            Label_VerUtility.Text = .BeforeVersion
            If .BeforeVersion = "" Then
                Label_ItemUtility.Enabled = False
                Label_VerUtility.Enabled = False
            End If
        End With
    End Sub


    Private Sub Button_Proxy_Click(sender As Object, e As EventArgs) Handles Button_Proxy.Click
        Dim NewChildForm As New frm_ProxySetting()
        With NewChildForm
            '-- 前回の値を設定 --
            .Combo_ProxyType.SelectedIndex = AppSettingInfor.ProxyCtr.Type
            .Text_Address.Text = AppSettingInfor.ProxyCtr.Address
            .Text_Port.Text = AppSettingInfor.ProxyCtr.Port
            .Text_UserName.Text = AppSettingInfor.ProxyCtr.Name
            .Text_Password.Text = AppSettingInfor.ProxyCtr.Password
            ' ShowDialog blocks until the dialog closes. A form shown modally is not disposed on
            ' close, so Dispose must follow.
            .ShowDialog()
            .Dispose()
        End With
    End Sub
End Class
