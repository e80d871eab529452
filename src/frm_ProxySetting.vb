' Lets the user pick a proxy type and, when PROXY_SETTING is chosen, enter an address, port, user
' name and password, then copies every field into AppSettingInfor.ProxyCtr on OK. Option Compare
' Text makes the file's string comparisons case-insensitive. Input is filtered twice: KeyPress
' handlers blank out disallowed keys and pastes, and TextChanged handlers restore the last
' accepted text. That text is held in two restore-point fields, which Enter seeds and each
' TextChanged refreshes. Shown, the combo handler and both TextChanged handlers each recompute the
' OK button state. They enable it for other proxy types, and for PROXY_SETTING only when
' Check_ProxyAddress and Check_ProxyPort accept the fields.
Option Compare Text
Imports System.Text

Public Class frm_ProxySetting
    ''' <summary>入力する前のプロキシアドレス</summary>
    Private beforeAddressTextChanged As String = ""
    ''' <summary>入力する前のプロキシポート</summary>
    Private beforePortTextChanged As String = ""
    ''' <summary>
    ''' フォームが表示された時に走る処理
    ''' </summary>
    Private Sub frm_ProxySetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Uses the same rule as the change handlers, so the first state matches what later edits
        ' would produce; VB's And evaluates both checks even when the first is False.
        If Combo_ProxyType.SelectedIndex <> PROXY_TYPE.PROXY_SETTING Then
            Button_OK.Enabled = True
        Else
            Button_OK.Enabled = Check_ProxyAddress(Text_Address.Text) And (PROXY_PORT_ERR_CODE <> Check_ProxyPort(Text_Port.Text))
        End If
    End Sub

    ''' <summary>
    ''' OKボタンを押した時に走る処理
    ''' </summary>
    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' Type stores the combo index, so the order of the combo items must match how
        ' ProxyCtr.Type is read. All fields are saved even when the type is not PROXY_SETTING.
        With AppSettingInfor.ProxyCtr
            .Type = Combo_ProxyType.SelectedIndex
            .Address = Text_Address.Text
            ' The port is stored as the text shown, already stripped of leading zeros by
            ' Text_Port_TextChanged.
            .Port = Text_Port.Text
            .Name = Text_UserName.Text
            .Password = Text_Password.Text
        End With
    End Sub

    ''' <summary>
    ''' プロキシタイプのコンボボックスが変更された時に走る処理
    ''' </summary>
    Private Sub Combo_ProxyType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo_ProxyType.SelectedIndexChanged
        ' Only PROXY_SETTING enables the address, port, user name and password fields.
        Label1.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Label2.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Label3.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Label4.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Text_Address.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        ' IIf evaluates both colors and returns Object, which is converted to Color on assignment;
        ' active fields get a pale yellow background.
        Text_Address.BackColor = IIf(Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING, Color.FromArgb(255, 255, 192), System.Drawing.SystemColors.Control)
        Text_Port.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Text_Port.BackColor = IIf(Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING, Color.FromArgb(255, 255, 192), System.Drawing.SystemColors.Control)
        Text_UserName.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Text_UserName.BackColor = IIf(Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING, Color.FromArgb(255, 255, 192), System.Drawing.SystemColors.Control)
        Text_Password.Enabled = (Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING)
        Text_Password.BackColor = IIf(Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING, Color.FromArgb(255, 255, 192), System.Drawing.SystemColors.Control)

        ' Switching type decides whether the fields count at all, so the OK state is recomputed
        ' here too.
        If Combo_ProxyType.SelectedIndex <> PROXY_TYPE.PROXY_SETTING Then
            Button_OK.Enabled = True
        Else
            Button_OK.Enabled = Check_ProxyAddress(Text_Address.Text) And (PROXY_PORT_ERR_CODE <> Check_ProxyPort(Text_Port.Text))
        End If
    End Sub

    ''' <summary>
    ''' プロキシアドレスに入力された時に走る処理
    ''' </summary>
    Private Sub Text_Address_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text_Address.KeyPress
        ' Asc gives the character code, so control keys arrive as codes below &H20; the empty Case
        ' branches let Backspace, Ctrl+Z, Ctrl+X and Ctrl+C through untouched.
        Select Case Asc(e.KeyChar)
            Case Keys.Back '1byte delete(Backspaceキー)
            Case &H1A '元に戻す(Ctrl+Zキー)
            Case &H18 '1byte切り取り(Ctrl+Xキー)
            Case &H3 '1byteコピー(Ctrl+Cキー)
            Case &H16 '1byteコピー貼り付け(Ctrl+Vキー)
                ' A paste is judged on the whole clipboard text: any character needing more than
                ' one byte in code page 932, or any of the listed symbols, blanks the key.
                If isOneByteChar(Clipboard.GetText()) = False Then
                    '1byte以外の場合
                    e.KeyChar = ""
                End If
                If Clipboard.GetText.Contains("!") Or _
                   Clipboard.GetText.Contains("""") Or _
                   Clipboard.GetText.Contains("#") Or _
                   Clipboard.GetText.Contains("$") Or _
                   Clipboard.GetText.Contains("%") Or _
                   Clipboard.GetText.Contains("&") Or _
                   Clipboard.GetText.Contains("'") Or _
                   Clipboard.GetText.Contains("(") Or _
                   Clipboard.GetText.Contains(")") Or _
                   Clipboard.GetText.Contains("=") Or _
                   Clipboard.GetText.Contains("~") Or _
                   Clipboard.GetText.Contains("|") Or _
                   Clipboard.GetText.Contains("^") Or _
                   Clipboard.GetText.Contains("\") Or _
                   Clipboard.GetText.Contains("`") Or _
                   Clipboard.GetText.Contains("@") Or _
                   Clipboard.GetText.Contains("{") Or _
                   Clipboard.GetText.Contains("[") Or _
                   Clipboard.GetText.Contains("]") Or _
                   Clipboard.GetText.Contains("}") Or _
                   Clipboard.GetText.Contains("+") Or _
                   Clipboard.GetText.Contains("*") Or _
                   Clipboard.GetText.Contains(";") Or _
                   Clipboard.GetText.Contains(":") Or _
                   Clipboard.GetText.Contains("<") Or _
                   Clipboard.GetText.Contains(">") Or _
                   Clipboard.GetText.Contains("?") Or _
                   Clipboard.GetText.Contains("_") Or _
                   Clipboard.GetText.Contains(",") Or _
                   Clipboard.GetText.Contains("/") Then
                    e.KeyChar = ""
                End If
            ' Typed characters are limited to 0-9, A-Z, a-z, hyphen and dot, and only while the
            ' box holds fewer than 254 characters; e.g. at 254 characters even a letter is
            ' blanked.
            Case &H30 To &H39, &H41 To &H5A, &H61 To &H7A, &H2D, &H2E
                If Text_Address.TextLength >= 254 Then
                    e.KeyChar = ""
                Else
                    '何もしない
                End If
            ' Any other character, such as a space or symbol, is blanked.
            Case Else
                e.KeyChar = ""
        End Select
    End Sub


    ''' <summary>
    ''' プロキシアドレスを入力する時に走る処理
    ''' </summary>
    Private Sub Text_Address_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Address.Enter
        ' Records the text on entry as the first restore point for Text_Address_TextChanged.
        beforeAddressTextChanged = Text_Address.Text
    End Sub

    ''' <summary>
    ''' プロキシアドレス変更時に走る処理
    ''' </summary>
    Private Sub Text_Address_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Address.TextChanged
        ' Checks the whole text after every change, catching changes made without a KeyPress, such
        ' as a paste from the context menu.
        If isOneByteChar(Text_Address.Text) = False Or _
           Text_Address.Text.Contains("!") Or _
           Text_Address.Text.Contains("#") Or _
           Text_Address.Text.Contains("$") Or _
           Text_Address.Text.Contains("%") Or _
           Text_Address.Text.Contains("&") Or _
           Text_Address.Text.Contains("'") Or _
           Text_Address.Text.Contains("(") Or _
           Text_Address.Text.Contains(")") Or _
           Text_Address.Text.Contains("=") Or _
           Text_Address.Text.Contains("~") Or _
           Text_Address.Text.Contains("|") Or _
           Text_Address.Text.Contains("^") Or _
           Text_Address.Text.Contains("\") Or _
           Text_Address.Text.Contains("`") Or _
           Text_Address.Text.Contains("@") Or _
           Text_Address.Text.Contains("{") Or _
           Text_Address.Text.Contains("[") Or _
           Text_Address.Text.Contains("]") Or _
           Text_Address.Text.Contains("}") Or _
           Text_Address.Text.Contains("+") Or _
           Text_Address.Text.Contains("*") Or _
           Text_Address.Text.Contains(";") Or _
           Text_Address.Text.Contains(":") Or _
           Text_Address.Text.Contains("<") Or _
           Text_Address.Text.Contains(">") Or _
           Text_Address.Text.Contains("?") Or _
           Text_Address.Text.Contains("_") Or _
           Text_Address.Text.Contains(",") Or _
           Text_Address.Text.Contains("/") Then
            ' Invalid text is reverted only for PROXY_SETTING. For other types it is kept and
            ' becomes the new baseline.
            If Me.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING Then
                ' Assigning Text raises TextChanged again; the restored value is the last accepted
                ' one, so the nested call keeps it and updates the restore point.
                Text_Address.Text = beforeAddressTextChanged
            End If
        End If
        ' Whatever text remains here becomes the restore point for the next change.
        beforeAddressTextChanged = Text_Address.Text

        If Combo_ProxyType.SelectedIndex <> PROXY_TYPE.PROXY_SETTING Then
            Button_OK.Enabled = True
        Else
            Button_OK.Enabled = Check_ProxyAddress(Text_Address.Text) And (PROXY_PORT_ERR_CODE <> Check_ProxyPort(Text_Port.Text))
        End If

    End Sub

    ''' <summary>
    ''' 1バイト文字かどうかを調べる
    ''' </summary>
    ''' <param name="str">調べる文字列</param>
    ''' <returns>1バイト文字ならTrueを返し、2バイト文字ならばFalseを返す</returns>
    Private Function isOneByteChar(ByVal str As String) As Boolean
        ' Code page 932 encodes single-byte characters in one byte and others in two, so the byte
        ' count equals the length only when every character is single-byte. For example, "proxy1"
        ' gives 6 bytes for 6 characters, while one full-width letter adds an extra byte. An empty
        ' string gives 0 = 0 and returns True.
        If Encoding.GetEncoding(932).GetBytes(str).Length = str.Length Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' プロキシポートに入力された時に走る処理
    ''' </summary>
    Private Sub Text_Port_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text_Port.KeyPress
        ' As in the address handler, the empty Case branches pass Backspace, Ctrl+Z, Ctrl+X and
        ' Ctrl+C through unchanged.
        Select Case Asc(e.KeyChar)
            Case Keys.Back '1byte delete(Backspaceキー)
            Case &H1A '元に戻す(Ctrl+Zキー)
            Case &H18 '1byte切り取り(Ctrl+Xキー)
            Case &H3 '1byteコピー(Ctrl+Cキー)
            Case &H16 '1byteコピー貼り付け(Ctrl+Vキー)
                ' A paste is kept only if it is at most six characters, parses as an Integer, has
                ' no sign or dot, and the resulting text stays within six characters.
                If Clipboard.GetText.Length > 6 Then
                    e.KeyChar = ""
                Else
                    Dim port As Integer = 0
                    If Integer.TryParse(Clipboard.GetText, port) Then
                        ' Integer.TryParse accepts a leading sign, so signs are rejected
                        ' separately here.
                        If Clipboard.GetText.Contains("+") Or _
                           Clipboard.GetText.Contains("-") Or _
                           Clipboard.GetText.Contains(".") Then
                            e.KeyChar = ""
                        End If

                        If (Text_Port.Text <> "") Then
                            ' The selection is replaced by the paste, so its length is subtracted;
                            ' e.g. "8080" with two characters selected and "123" pasted gives 3 +
                            ' 4 - 2 = 5, which is allowed.
                            If (Clipboard.GetText.Length + Text_Port.TextLength - Text_Port.SelectionLength) > 6 Then
                                e.KeyChar = ""
                            End If
                        End If
                    Else
                        e.KeyChar = ""
                    End If
                End If

            Case &H30 To &H39
                ' A zero cannot start an empty box, which keeps typed values free of leading
                ' zeros.
                If Asc(e.KeyChar) = &H30 And Text_Port.TextLength = 0 Then
                    e.KeyChar = ""
                End If
                ' At six characters a digit is allowed only when it replaces a selection.
                If Text_Port.TextLength >= 6 And Text_Port.SelectionLength = 0 Then
                    e.KeyChar = ""
                Else
                    '何もしない
                End If
            Case Else
                e.KeyChar = ""
        End Select
    End Sub

    ''' <summary>
    ''' プロキシポートに入力する前に保存する処理
    ''' </summary>
    Private Sub Text_Port_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Port.Enter
        ' Records the text on entry as the first restore point for Text_Port_TextChanged.
        beforePortTextChanged = Text_Port.Text
    End Sub

    ''' <summary>
    ''' プロキシポートを入力した時に走る処理
    ''' </summary>
    Private Sub Text_Port_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_Port.TextChanged
        ' flag stays True unless PROXY_SETTING is selected and a check fails.
        Dim flag As Boolean = True
        Dim port As Integer = 0
        ' A lone "0" is undone, returning the box to its text before the last edit.
        If Text_Port.Text = "0" Then
            Text_Port.Undo()
        End If

        If Text_Port.Text.Length > 0 Then
            ' Text that is not single-byte or does not parse as an Integer is restored to the last
            ' accepted value, but only for PROXY_SETTING.
            If Not isOneByteChar(Text_Port.Text) Or Not Integer.TryParse(Text_Port.Text, port) Then
                If Me.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING Then
                    Text_Port.Text = beforePortTextChanged
                End If
            End If
            If Text_Port.Text.Length > 0 Then
                ' Leading zeros are stripped, e.g. "0080" becomes "80"; the assignment raises
                ' TextChanged again for the trimmed text.
                If Text_Port.Text.Substring(0, 1) = "0" Then
                    Text_Port.Text = Text_Port.Text.TrimStart("0"c)
                End If
            End If
        End If
        ' Text longer than six characters is restored to the last accepted value, again only for
        ' PROXY_SETTING.
        If Text_Port.Text.Length > 6 Then
            If Me.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING Then
                Text_Port.Text = beforePortTextChanged
            End If
        End If
        ' Whatever text remains becomes the restore point for the next change.
        beforePortTextChanged = Text_Port.Text

        ' Here OK needs a port that Check_ProxyPort accepts and an address that Check_ProxyAddress
        ' accepts. Other proxy types always enable OK.
        If Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING Then
            ' The port check runs first, so a rejected port disables OK without consulting
            ' Check_ProxyAddress.
            If PROXY_PORT_ERR_CODE = Check_ProxyPort(Text_Port.Text) Then
                flag = False
            ElseIf Not Check_ProxyAddress(Text_Address.Text) Then
                flag = False
            Else
                flag = True
            End If
        End If
        Button_OK.Enabled = flag

    End Sub

End Class
