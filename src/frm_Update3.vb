' Builds the update-selection dialog for the firmware, the C4000 manual and the utility, each
' described by an entry in the shared UpdateInfor table. On load, UpdateCheck compares each
' entry's installed and offered version strings and sets its Update flag. That flag then enables
' and ticks the entry's checkbox. Any checkbox change copies all three ticks into the entries'
' UpdateReq fields and enables Button_Next only while at least one box is ticked. Option Compare
' Text makes the string = and <> tests here case-insensitive.
Option Compare Text

Public Class frm_Update3

    ''' <summary>
    ''' UpdateCheck has to run before each item's labels and checkbox are filled, because it is what
    ''' sets .Update. The three item blocks below follow the same order and do not depend on one
    ''' another.
    ''' </summary>
    Private Sub frm_Update3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '********** Check FW **********
        With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
            '**************************************************
            '* Check Local Version(UpdateCheck) of Firmware
            '**************************************************
            UpdateCheck(UPDATE_ITEM.ITEM_FIRMWARE)
            '**************************************************
            '* Display Version of Firmware
            '**************************************************
            Label_FWNowVer.Text = .BeforeVersion
            ' The first two characters of the new firmware version are shown as "**", and an empty
            ' version stays empty. Example: "1.23" displays as "**23".
            Label_FWNeoVer.Text = IIf(.AfterVersion = "", "", "**" + Mid(.AfterVersion, 3))

            '**************************************************
            '* Enable of Firmware Checkbox
            '**************************************************
            Check_FW.Enabled = (.Update <> UPDATE_INF.UPDATE_FALSE)
            ' Setting Checked raises Check_Item_CheckedChanged whenever the value changes, so
            ' UpdateReq and Button_Next are already set before the user acts. The handler may run
            ' while later checkboxes still hold their initial state, but each later change runs it
            ' again.
            Check_FW.Checked = (.Update <> UPDATE_INF.UPDATE_FALSE)

        End With

        '********** Check Manual **********
        With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
            '**************************************************
            '* Set C4000 Manual Name
            '**************************************************
            Check_Manual.Text = My.Resources.MyResources.ReString_C4000Manual

            '**************************************************
            '* Check Local Version(UpdateCheck) of C4000 Manual
            '**************************************************
            UpdateCheck(UPDATE_ITEM.ITEM_C4000MANUAL)
            '**************************************************
            '* Display Version of C4000 Manual
            '**************************************************
            Label_ManualNowVer.Text = .BeforeVersion
            Label_ManualNeoVer.Text = .AfterVersion
            '**************************************************
            '* Enable of C4000 Manual Checkbox
            '**************************************************
            Check_Manual.Enabled = (.Update <> UPDATE_INF.UPDATE_FALSE)
            Check_Manual.Checked = (.Update <> UPDATE_INF.UPDATE_FALSE)

        End With

        '********** Check Utility **********
        With UpdateInfor(UPDATE_ITEM.ITEM_UTILITY)
            '**************************************************
            '* Set C4000 Utility Name
            '**************************************************
            Check_Utility.Text = My.Resources.MyResources.ReString_C4000Title

            '**************************************************
            '* Check Local Version(UpdateCheck) of Utility
            '**************************************************
            UpdateCheck(UPDATE_ITEM.ITEM_UTILITY)

            '**************************************************
            '* Display Version of Utility
            '**************************************************
            Label_UtilityNowVer.Text = .BeforeVersion
            Label_UtilityNeoVer.Text = .AfterVersion
            '**************************************************
            '* Enable of Utility Checkbox
            '**************************************************
            Check_Utility.Enabled = (.Update <> UPDATE_INF.UPDATE_FALSE)
            Check_Utility.Checked = (.Update <> UPDATE_INF.UPDATE_FALSE)
        End With


        ' This tests Enabled, not Checked, so it asks whether any item could be updated at all. If
        ' none can, the dialog becomes a notice with Back disabled and Cancel relabelled OK.
        If (Check_FW.Enabled Or Check_Manual.Enabled Or Check_Utility.Enabled) Then
            Label_Message.Text = My.Resources.MyResources.ReString_UpdateMsg1
        Else
            Label_Message.Text = My.Resources.MyResources.ReString_UpdateMsg2
            Button_Cancel.Text = "OK"
            Button_TurnBack.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' One handler serves all three checkboxes and ignores sender. It rewrites every item's
    ''' UpdateReq from the current boxes, so after any change all three fields match the boxes.
    ''' </summary>
    Private Sub Check_Item_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check_Manual.CheckedChanged, Check_Utility.CheckedChanged, Check_FW.CheckedChanged
        '************************************************************
        '* According to "Check_FW" state, Check_Manual" state and "Check_Utility"
        '* state is updated
        '************************************************************
        UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE).UpdateReq = IIf(Check_FW.Checked, UPDATE_INF.UPDATE_TRUE, UPDATE_INF.UPDATE_FALSE)
        UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL).UpdateReq = IIf(Check_Manual.Checked, UPDATE_INF.UPDATE_TRUE, UPDATE_INF.UPDATE_FALSE)
        UpdateInfor(UPDATE_ITEM.ITEM_UTILITY).UpdateReq = IIf(Check_Utility.Checked, UPDATE_INF.UPDATE_TRUE, UPDATE_INF.UPDATE_FALSE)

        If (Check_FW.Checked Or Check_Manual.Checked Or Check_Utility.Checked) Then
            '************************************************************
            '* "Button_Next" is enabled
            '************************************************************
            Button_Next.Enabled = True
        Else
            '************************************************************
            '* "Button_Next" is disabled
            '************************************************************
            Button_Next.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Decides whether one item needs updating by reducing both version strings to integers and
    ''' comparing them. The result is stored only in that entry's .Update field.
    ''' </summary>
    Private Sub UpdateCheck(ByVal UpdateModule As UPDATE_ITEM)
        Dim _NowVersion As String
        Dim _NeoVersion As String
        Dim _StrFind As Integer
        Dim HyphenFound As Boolean = False
        Dim _NumWork As Integer
        With UpdateInfor(UpdateModule)
            ' No update is the default, and it stays that way when either version string is empty.
            .Update = UPDATE_INF.UPDATE_FALSE
            Try
                ' And evaluates both sides, and the comparison is skipped when either string is
                ' empty.
                If .BeforeVersion <> "" And .AfterVersion <> "" Then
                    '************************************************************
                    '* Reference version is updated to variable 
                    '* A string that is removed a number and an alphabet besides
                    '* version information of Now
                    '************************************************************
                    _NowVersion = .BeforeVersion.Replace(".", "")
                    ' A hyphen counts only when it is not the first character. In that case
                    ' everything before it is dropped and only the part after the hyphen is
                    ' compared. For example, "1.00-0105" becomes "100-0105", the hyphen is at
                    ' index 3, "-0105" is kept, and it compares as 105.
                    _StrFind = _NowVersion.IndexOf("-")
                    If _StrFind > 0 Then
                        _NowVersion = _NowVersion.Remove(0, _StrFind)
                        HyphenFound = True
                    End If
                    ' Hyphens, including a leading one, and commas are stripped in every case.
                    ' Without a counted hyphen, "1.2.3" compares as 123.
                    _NowVersion = _NowVersion.Replace("-", "")
                    _NowVersion = _NowVersion.Replace(",", "")
                    If HyphenFound = True Then
                        If Integer.TryParse(_NowVersion, _NumWork) = False Then
                            ' If the part after the hyphen is still not numeric, its third
                            ' character is dropped once, so "1.0-12A3" gives "12A3" and then
                            ' "123". A string shorter than three characters throws here and ends
                            ' up in the Catch.
                            _NowVersion = _NowVersion.Remove(2, 1)
                        End If
                    End If

                    '************************************************************
                    '* Reference version is updated to variable 
                    '************************************************************
                    '* A string that is removed a number and an alphabet besides
                    '* version information of Neo
                    '************************************************************
                    HyphenFound = False
                    ' Same reduction as above, applied to the offered version. HyphenFound was
                    ' reset first so the installed version's result does not carry over.
                    _NeoVersion = .AfterVersion.Replace(".", "")
                    _StrFind = _NeoVersion.IndexOf("-")
                    If _StrFind > 0 Then
                        _NeoVersion = _NeoVersion.Remove(0, _StrFind)
                        HyphenFound = True
                    End If
                    _NeoVersion = _NeoVersion.Replace("-", "")
                    _NeoVersion = _NeoVersion.Replace(",", "")
                    If HyphenFound = True Then
                        If Integer.TryParse(_NeoVersion, _NumWork) = False Then
                            _NeoVersion = _NeoVersion.Remove(2, 1)
                        End If
                    End If
                    '************************************************************
                    '* _NowVersion(integer expression) and _NeoVersion(integer expression)
                    '* are compared, and the result is set to updated
                    '* When _NowVersion is lower than _NeoVersion
                    '************************************************************
                    If Integer.Parse(_NowVersion) < Integer.Parse(_NeoVersion) Then
                        ' Only a strictly larger offered number marks the item; an equal or
                        ' smaller one leaves it false.
                        .Update = UPDATE_INF.UPDATE_TRUE
                    End If
                End If
            Catch ex As Exception
                ' Any failure, such as a string that is still not an integer after the reduction
                ' or a number beyond Integer range, is treated as an available update. The item's
                ' checkbox is then enabled and ticked.
                .Update = UPDATE_INF.UPDATE_TRUE
            End Try
        End With
    End Sub
End Class
