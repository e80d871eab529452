Option Compare Text

Public Class frm_Update2

    ''' <summary>
    ''' Set only by the Cancel button and polled by the wait loop in Load, which uses DoEvents so
    ''' the click can be handled while Load is still running.
    ''' </summary>
    Dim CancelFlag As Boolean = False

    '-----------------------------------------------------------------------
    '	Form Loading.
    '-----------------------------------------------------------------------
    Private Sub frm_Update2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The marquee animates while the list is fetched. Minimum, Maximum and Value only matter
        ' after each exit path switches the bar to Continuous with Value 0.
        With ProgressBar1
            .Style = ProgressBarStyle.Marquee
            .MarqueeAnimationSpeed = 20
            .Value = 0
            .Minimum = 0
            .Maximum = 100
        End With

        ' Load normally runs before the form is visible. Showing and repainting it here lets it
        ' appear before the blocking network calls below.
        Me.Show()
        Me.Activate()
        Me.Update()

        Dim StartTime As DateTime = Now
        Dim FinishTime As TimeSpan
        Dim GetFileString As String
        Dim CheckResult As Boolean

        '檢核Proxy設定
        If (AppSettingInfor.ProxyCtr.Type = PROXY_TYPE.PROXY_SETTING) Then
            ' Or evaluates both checks. An invalid address or a port check returning
            ' PROXY_PORT_ERR_CODE ends Load with no request sent, leaving only Turn Back enabled.
            If ((Check_ProxyAddress(AppSettingInfor.ProxyCtr.Address) = False) Or (Check_ProxyPort(AppSettingInfor.ProxyCtr.Port) = PROXY_PORT_ERR_CODE)) Then
                Label1.Text = My.Resources.MyResources.ReString_UpdateMsg13
                ProgressBar1.Style = ProgressBarStyle.Continuous
                ProgressBar1.Value = 0
                Button_TurnBack.Enabled = True
                Exit Sub
            End If
        End If

        '下載檔案
        GetFileString = Get_SaverFileString(UpdateSaver & "/" & UpdateFolder & "/" & UPDATE_INFOR_FILE)

        '檢核下載資訊(解析字串, 設定filename, filesize)
        CheckResult = Check_C4000_UpdateInfor(GetFileString)

        ' StartTime was taken before the download, so the form stays for at least 5 seconds in
        ' total. For example, a 2 s download leaves about 3 s of looping, while a 7 s download
        ' passes through once. A Cancel click during the download itself is only seen here.
        Do

            Application.DoEvents()

            '檢查使用者是否已取消
            If CancelFlag Then
                ' Cancelling throws away CheckResult. The caller sees DialogResult.Cancel whatever
                ' the list contained.
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If

            FinishTime = Now - StartTime
        Loop Until (FinishTime.TotalSeconds > 5)

        ' Only a parsed list enables Next. It does not mean any item has a newer version, since
        ' Check_C4000_UpdateInfor returns True even when no line matches.
        If CheckResult Then
            Label1.Text = My.Resources.MyResources.ReString_UpdateMsg3
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = 0
            Button_TurnBack.Enabled = True
            Button_Next.Enabled = True
        Else
            Label1.Text = My.Resources.MyResources.ReString_UpdateMsg13
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = 0
            Button_TurnBack.Enabled = True
        End If

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        CancelFlag = True
    End Sub

    ''' <summary>
    ''' Returns the whole response body as text. On any request or read error it shows
    ''' Err.Description in a message box and returns "" or whatever was read before the failure, so
    ''' callers never get Nothing.
    ''' </summary>
    Public Function Get_SaverFileString(ByVal FileName As String) As String
        Dim Req As Net.HttpWebRequest = CType(Net.WebRequest.Create(FileName), Net.HttpWebRequest)
        With AppSettingInfor.ProxyCtr
            Select Case .Type
                Case PROXY_TYPE.PROXY_OFF
                    ' Nothing bypasses every proxy. GetSystemWebProxy instead follows the system's
                    ' proxy settings.
                    Req.Proxy = Nothing
                Case PROXY_TYPE.PROXY_DEFAULT
                    Req.Proxy = Net.WebRequest.GetSystemWebProxy()
                Case PROXY_TYPE.PROXY_SETTING
                    Dim MyProxy As Net.WebProxy = New Net.WebProxy(.Address & ":" & .Port)
                    ' Credentials are attached only when both name and password are non-empty.
                    ' Otherwise the proxy is used without authentication.
                    If (.Name <> "" And .Password <> "") Then
                        MyProxy.Credentials = New Net.NetworkCredential(.Name, .Password)
                    End If
                    Req.Proxy = MyProxy
            End Select
        End With

        Dim Read As String = ""
        Dim Rsp As Net.HttpWebResponse = Nothing
        Try
            Rsp = CType(Req.GetResponse(), Net.HttpWebResponse)
            Dim RspStream As IO.Stream = Rsp.GetResponseStream()
            Dim Reader As IO.StreamReader = New IO.StreamReader(RspStream)
            Try
                Read = Reader.ReadToEnd()
            Catch ex As Exception
                MessageBox.Show(Err.Description, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Reader.Close()
                Reader.Dispose()
                RspStream.Close()
                RspStream.Dispose()
            End Try
        Catch ex As Exception
            MessageBox.Show(Err.Description, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closed in the outer Finally so the connection is released even if reading the stream
            ' failed.
            If Not Rsp Is Nothing Then Rsp.Close()
        End Try
        Return Read
    End Function

    ''' <summary>
    ''' Fills UpdateInfor from the downloaded list. The first line must equal UPDATE_INFOR_HEADER,
    ''' and Option Compare Text makes that check and the Select Case below case-insensitive. Any
    ''' exception, such as a line too short to index or a bad size for Integer.Parse, returns False
    ''' and leaves earlier entries as already modified.
    ''' </summary>
    Private Function Check_C4000_UpdateInfor(ByVal UpdateInforString As String) As Boolean
        Try
            ' Splits on CRLF only. A list using bare LF becomes one line, fails the header check
            ' and returns False. An empty download likewise yields a single "" line.
            Dim sLine() As String = Split(UpdateInforString, vbCrLf, -1, CompareMethod.Text)
            If sLine(0) = UPDATE_INFOR_HEADER Then
                Dim sInfor() As String
                Dim Loop1 As Integer
                For Loop1 = 1 To sLine.Length - 1
                    sInfor = sLine(Loop1).Split(","c)
                    Select Case sInfor(UPDATE_INFOR_TYPE.UPDATE_MODULE)
                        Case UPDATE_FIRMWARE_C4000
                            With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
                                ' A matching line with fewer than 9 fields marks the item as not
                                ' updated by copying BeforeVersion into AfterVersion.
                                If sInfor.Length < 9 Then
                                    .AfterVersion = .BeforeVersion
                                Else
                                    .AfterVersion = sInfor(UPDATE_INFOR_TYPE.UPDATE_VERSION)
                                    .AfterSUM = sInfor(UPDATE_INFOR_TYPE.UPDATE_SUM)
                                    ' The URL is server/folder/item folder/version/file name. The
                                    ' manual and utility cases also insert the install language
                                    ' before the file name.
                                    .UpdateFileName = UpdateSaver & "/" & UpdateFolder & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FOLDER) & "/" & .AfterVersion & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                    .CopyFileName = UpdateTempPath & "\" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                    .FileSize = Integer.Parse(sInfor(UPDATE_INFOR_TYPE.UPDATE_FILESIZE))
                                    ' The file name comes from the server. If it resolves outside
                                    ' UpdateTempPath (for example through "..\"), the item is
                                    ' treated as not updated instead of being size-checked.
                                    If Is_PathInFolder(UpdateTempPath, .CopyFileName) Then
                                        Check_UpdateModule(UPDATE_ITEM.ITEM_FIRMWARE)
                                    Else
                                        .AfterVersion = .BeforeVersion
                                    End If
                                End If
                            End With
                        Case UPDATE_WIN_MANUAL_C4000
                            '只下載當下OS相同語系的檔案 & 有安裝Software Manual模組
                            With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
                                ' Only lines whose country field matches InstLanguage, and only
                                ' when the module is installed (BeforeVersion not empty), change
                                ' this entry. Other lines leave it untouched.
                                If ((.InstLanguage = sInfor(UPDATE_INFOR_TYPE.UPDATE_COUNTRY)) AndAlso (.BeforeVersion <> "")) Then
                                    If sInfor.Length < 9 Then
                                        .AfterVersion = .BeforeVersion
                                    Else
                                        .AfterVersion = sInfor(UPDATE_INFOR_TYPE.UPDATE_VERSION)
                                        ' Cleared because this case has no checksum to compare
                                        ' against later.
                                        .AfterSUM = ""
                                        .UpdateFileName = UpdateSaver & "/" & UpdateFolder & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FOLDER) & "/" & .AfterVersion & "/" & .InstLanguage & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                        .CopyFileName = UpdateTempPath & "\" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                        .FileSize = Integer.Parse(sInfor(UPDATE_INFOR_TYPE.UPDATE_FILESIZE))
                                        If Is_PathInFolder(UpdateTempPath, .CopyFileName) Then
                                            Check_UpdateModule(UPDATE_ITEM.ITEM_C4000MANUAL)
                                        Else
                                            .AfterVersion = .BeforeVersion
                                        End If
                                    End If
                                End If
                            End With
                        Case UPDATE_WIN_UTILITY
                            '只下載當下OS相同語系的檔案
                            With UpdateInfor(UPDATE_ITEM.ITEM_UTILITY)
                                ' Same filtering as the manual case: language must match and the
                                ' module must already be installed.
                                If ((.InstLanguage = sInfor(UPDATE_INFOR_TYPE.UPDATE_COUNTRY)) AndAlso (.BeforeVersion <> "")) Then
                                    If sInfor.Length < 9 Then
                                        .AfterVersion = .BeforeVersion
                                    Else
                                        .AfterVersion = sInfor(UPDATE_INFOR_TYPE.UPDATE_VERSION)
                                        .AfterSUM = ""
                                        .UpdateFileName = UpdateSaver & "/" & UpdateFolder & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FOLDER) & "/" & .AfterVersion & "/" & .InstLanguage & "/" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                        .CopyFileName = UpdateTempPath & "\" & sInfor(UPDATE_INFOR_TYPE.UPDATE_FILENAME)
                                        .FileSize = Integer.Parse(sInfor(UPDATE_INFOR_TYPE.UPDATE_FILESIZE))
                                        If Is_PathInFolder(UpdateTempPath, .CopyFileName) Then
                                            Check_UpdateModule(UPDATE_ITEM.ITEM_UTILITY)
                                        Else
                                            .AfterVersion = .BeforeVersion
                                        End If
                                    End If
                                End If
                            End With
                    End Select
                Next
                ' True means the header matched and every line parsed, regardless of how many
                ' items gained a newer AfterVersion.
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appending "\" before normalising makes the prefix test stop at a folder boundary. For
    ''' example, with base "C:\Tmp\", the file "C:\TmpX\a" fails because it does not start with
    ''' "C:\Tmp\". The length test rejects the folder itself, and invalid paths return False.
    ''' </summary>
    Private Function Is_PathInFolder(ByVal FolderPath As String, ByVal FullName As String) As Boolean
        Try
            Dim BaseFull As String = IO.Path.GetFullPath(FolderPath & "\")
            Dim FileFull As String = IO.Path.GetFullPath(FullName)
            Return FileFull.StartsWith(BaseFull, StringComparison.OrdinalIgnoreCase) AndAlso (FileFull.Length > BaseFull.Length)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Confirms an item's download by requesting its UpdateFileName with the same proxy rules as
    ''' Get_SaverFileString. The body is never read; only ContentLength is compared with the listed
    ''' FileSize.
    ''' </summary>
    Private Sub Check_UpdateModule(ByVal ItemType As UPDATE_ITEM)

        With UpdateInfor(ItemType)

            Dim Req1 As Net.HttpWebRequest = CType(Net.WebRequest.Create(.UpdateFileName), Net.HttpWebRequest)

            ' Inside this inner With, leading dots refer to the proxy settings. After End With
            ' they refer to the UpdateInfor entry again.
            With AppSettingInfor.ProxyCtr
                Select Case .Type
                    Case PROXY_TYPE.PROXY_OFF
                        Req1.Proxy = Nothing
                    Case PROXY_TYPE.PROXY_DEFAULT
                        Req1.Proxy = Net.WebRequest.GetSystemWebProxy()
                    Case PROXY_TYPE.PROXY_SETTING
                        Dim MyProxy As Net.WebProxy = New Net.WebProxy(.Address & ":" & .Port)
                        If (.Name <> "" And .Password <> "") Then
                            MyProxy.Credentials = New Net.NetworkCredential(.Name, .Password)
                        End If
                        Req1.Proxy = MyProxy
                End Select
            End With
            Dim Rsp1 As Net.HttpWebResponse = Nothing

            Try
                Rsp1 = CType(Req1.GetResponse, Net.HttpWebResponse)
                ' An unknown length reports -1 and so never matches. Any mismatch or request
                ' failure reverts AfterVersion to BeforeVersion, so the item is not offered for
                ' update.
                If (.FileSize <> Rsp1.ContentLength) Then
                    .AfterVersion = .BeforeVersion
                End If
            Catch ex As Exception
                .AfterVersion = .BeforeVersion
            Finally
                If Not Rsp1 Is Nothing Then Rsp1.Close()
            End Try
        End With
    End Sub

End Class
