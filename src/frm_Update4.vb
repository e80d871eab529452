Option Compare Text
Imports System.IO
Imports System.Threading
Imports System.Threading.Thread

Public Class frm_Update4

    ''' <summary>
    ''' Header letters are matched against the first character of each line of the download file in
    ''' Read_DownloadFile. Under Option Compare Text the match ignores case, so "u" selects
    ''' HEADER_USER as well.
    ''' </summary>
    Private Const HEADER_BOOT As String = "B"
    Private Const HEADER_USER As String = "U"
    Private Const HEADER_FONT As String = "F"
    Private Const HEADER_IMAGE As String = "I"

    ''' <summary>
    ''' The second character of a data line is compared with these codes in Set_DownloadData to
    ''' choose the two-byte prefix of the binary command.
    ''' </summary>
    Private Const CTRCODE_ADRESS As String = "A"
    Private Const CTRCODE_PROGRAM As String = "P"

    Private Const DL_RECODE_LENG As Integer = 4386
    Private Const DL_ADDLES_LENG As Integer = 8

    Private Const WAIT_TIME As Integer = 500
    ''' <summary>
    ''' This is an upper bound, not a length. New Byte(GET_PACKET_SIZE) creates 32768 elements, so
    ''' each Read in Copy_SaverFile asks for up to 32 KB.
    ''' </summary>
    Private Const GET_PACKET_SIZE As Integer = 32 * 1024 - 1

    ''' <summary>
    ''' The values are distinct powers of two, so they can be combined with Or and tested with And
    ''' as independent flags.
    ''' </summary>
    Private Enum DL_SEL_BIT As Byte
        BIT_BOOT = 1
        BIT_USER = 2
        BIT_IMAGE = 4
        BIT_FONT = 8
    End Enum

    Private Enum DL_MODULE
        DL_BOOT
        DL_USER
        DL_IMAGE
        DL_FONT
        DL_MAX
    End Enum

    Private Enum DL_TYPE
        DLTYPE_B = 0
        DLTYPE_MS
        DLTYPE_MSF
        DLTYPE_MSI
        DLTYPE_MSIF

    End Enum

    ''' <summary>
    ''' Auto-numbering continues from &amp;H40, so BUSY is &amp;H41 and FAILURE is &amp;H42.
    ''' DLStatusChk compares the status byte of the device reply with these values.
    ''' </summary>
    Private Enum DLPRO_STATUS As Byte
        DLSTA_IDLE = &H40
        DLSTA_BUSY
        DLSTA_FAILURE
    End Enum

    ''' <summary>
    ''' Load runs the update sequence only while this is OFF. It is set to ON for the run and reset
    ''' to OFF by any failed step or by the utility step. If it is still ON afterwards, the
    ''' completion display and the temp-folder cleanup run.
    ''' </summary>
    Public UpdateCompReq As UPDATE_COMP_REQ
    ''' <summary>
    ''' Set by the Cancel button and read only inside the download loop of Copy_SaverFile. Of the
    ''' three update steps, only the firmware and manual steps reset it to False.
    ''' </summary>
    Private CancelFlag As Boolean = False
    ''' <summary>
    ''' アップデート画面
    ''' </summary>
    ''' <remarks>アップデートボタン押し下げ時に表示</remarks>
    Private Sub frm_Update4_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim Loopc As Integer
        Dim ResultCode As Boolean

        ' If the form is loaded while UpdateCompReq is already ON, the sequence is skipped and
        ' control falls straight to the completion branch.
        If UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_OFF Then
            UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_ON
            If Directory.Exists(UpdateTempPath) = False Then
                Directory.CreateDirectory(UpdateTempPath)

            End If
            Label_Title1.Text = My.Resources.MyResources.ReString_UpdateLabel1
            Label_Title2.Text = My.Resources.MyResources.ReString_UpdateLabel2

            ' Load runs before the form is visible. Show, Activate and Update paint it now,
            ' because the steps below run synchronously on the UI thread.
            Me.Show()
            Me.Activate()
            Update()
            Loopc = 0
            ' Loopc selects the step: 0 firmware, 1 manual, 3 utility. For Loopc 2 no case
            ' matches, so ResultCode keeps the True that let the loop reach 2, and the loop moves
            ' on to 3. A False result sets Loopc to 4, which ends the loop, and marks the run as
            ' failed.
            Do
                Select Case Loopc
                    Case 0
                        ResultCode = Ctr_UpdateModuleFW()
                    Case 1
                        ResultCode = Ctr_UpdateModuleManual()
                    Case 3
                        ResultCode = Ctr_UpdateModuleUtility()
                End Select
                If ResultCode = True Then
                    Loopc += 1
                Else
                    Loopc = 4
                    UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_OFF
                End If
            Loop While Loopc < 4
        End If

        'Progress completed 
        If UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_ON Then
            ' Temp files are deleted one by one before the folder itself is removed recursively.
            ' Any exception from either deletion is swallowed by the empty Catch, so cleanup
            ' problems never change the result shown.
            UpDate_Comp()
            Try
                For Each DeleteFiles In Directory.GetFiles(UpdateTempPath)
                    File.Delete(DeleteFiles)
                Next
                'Delete temporary folder
                If Directory.Exists(UpdateTempPath) Then
                    Directory.Delete(UpdateTempPath, True)
                End If
            Catch myException As Exception
            End Try
        Else
            ' Failure path: the failing step has already written its own message, and that message
            ' is replaced here by the general one.
            Me.Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg19
        End If

        Me.Button_OK.Enabled = True
        Me.Button_Cancel.Enabled = False
    End Sub
    ''' <summary>
    ''' Firmware program
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Ctr_UpdateModuleFW() As Boolean

        ' Defaults to True, so an item that does not need updating counts as success and the
        ' sequence in Load continues.
        Ctr_UpdateModuleFW = True
        Try
            With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
                If .UpdateReq <> UPDATE_INF.UPDATE_TRUE Then
                    Exit Function
                End If

                Progress_FileGet.Value = 0
                Progress_Update.Value = 0
                ' This clears any cancel left from an earlier step, so the download below starts
                ' uncancelled.
                CancelFlag = False
                Button_Cancel.Enabled = True
                Label_GetCount.Text = Progress_FileGet.Value.ToString & "%"
                Label_SetCount.Text = Progress_Update.Value.ToString & "%"
                Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg4


                Label_Title1.Text = My.Resources.MyResources.ReString_UpdateLabel1
                ' Copy_SaverFile fetches the file from .UpdateFileName into .CopyFileName on disk.
                ' The device steps below read from that local copy.
                If Copy_SaverFile(.UpdateFileName, .CopyFileName, .FileSize) Then
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg8

                    Label_Title2.Text = My.Resources.MyResources.ReString_UpdateLabel2
                    Progress_Update.Value = 0
                    ' Cancel is disabled for the device phase because none of the device steps
                    ' checks CancelFlag.
                    Button_Cancel.Enabled = False
                    Dim loopc As Integer
                    Dim funcRes As Boolean
                    loopc = 0
                    ' The device steps must run in this order: start download mode (DV), erase,
                    ' write every line, end download (DD), shut the system down (DN), then wait
                    ' for the reconnect. The first step returning False sets loopc to 6, which
                    ' stops the loop, and that False becomes the result.
                    Do
                        Select Case loopc
                            Case 0
                                funcRes = Download_Start()
                            Case 1
                                funcRes = Req_AreaErace()
                            Case 2
                                funcRes = Read_DownloadFile(.CopyFileName)
                            Case 3
                                funcRes = End_Download()
                            Case 4
                                funcRes = Shutdown_System()
                            Case 5
                                funcRes = Wait_ReConnect()

                        End Select
                        If funcRes = True Then
                            loopc += 1
                        Else
                            loopc = 6
                        End If
                    Loop While loopc < 6
                    Ctr_UpdateModuleFW = funcRes
                Else
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg14
                    Ctr_UpdateModuleFW = False
                End If

            End With
        Catch myException As Exception
            ' This also catches exceptions that Copy_SaverFile does not handle itself, such as
            ' those from creating the request or from GetResponse.
            Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg14
            Ctr_UpdateModuleFW = False
        End Try

    End Function
    ''' <summary>
    ''' Manual program
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Ctr_UpdateModuleManual() As Boolean

        ' True means either that the manual was not requested or that its installer ran to exit.
        ' Only a failed download or an exception gives False.
        Ctr_UpdateModuleManual = True

        Try

            With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
                If .UpdateReq <> UPDATE_INF.UPDATE_TRUE Then
                    Exit Function
                End If

                Progress_FileGet.Value = 0
                Progress_Update.Value = 0
                CancelFlag = False
                Button_Cancel.Enabled = True
                Label_GetCount.Text = Progress_FileGet.Value.ToString & "%"
                Label_SetCount.Text = Progress_Update.Value.ToString & "%"
                Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg5


                Label_Title1.Text = My.Resources.MyResources.ReString_UpdateLabel1
                ' The downloaded file is executed directly with Process.Start, so .CopyFileName
                ' must be something Windows can start. The UI thread then blocks in WaitForExit
                ' until the installer ends.
                If Copy_SaverFile(.UpdateFileName, .CopyFileName, .FileSize) Then
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg9

                    Label_Title2.Text = My.Resources.MyResources.ReString_UpdateLabel2
                    Button_Cancel.Enabled = False
                    'Run installer
                    Dim exProc As Process = Process.Start(.CopyFileName)
                    ' No messages are pumped while waiting, so the form does not repaint until the
                    ' installer exits.
                    exProc.WaitForExit()
                    exProc.Close()
                    exProc.Dispose()
                    'Progress completed
                    Progress_Update.Value = 100
                    Label_SetCount.Text = Progress_Update.Value.ToString & "%"
                    ' The pause pumps messages so the 100% display is painted before Load moves on
                    ' to the next step.
                    ProcessWait(WAIT_TIME)
                Else
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg15
                    Ctr_UpdateModuleManual = False
                End If

            End With
        Catch myException As Exception
            Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg15
            Ctr_UpdateModuleManual = False
        End Try

    End Function
    ''' <summary>
    ''' Utility program
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Ctr_UpdateModuleUtility() As Boolean

        ' On success this step never returns to the update loop in any useful way: it closes the
        ' form and calls Application.Exit.
        Ctr_UpdateModuleUtility = True

        Try
            With UpdateInfor(UPDATE_ITEM.ITEM_UTILITY)
                If .UpdateReq <> UPDATE_INF.UPDATE_TRUE Then
                    Exit Function
                End If

                ' Unlike the firmware and manual steps, this step does not reset CancelFlag or
                ' enable the Cancel button.
                Progress_FileGet.Value = 0
                Progress_Update.Value = 0
                Label_GetCount.Text = Progress_FileGet.Value.ToString & "%"
                Label_SetCount.Text = Progress_Update.Value.ToString & "%"
                Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg6


                Label_Title1.Text = My.Resources.MyResources.ReString_UpdateLabel1

                If Copy_SaverFile(.UpdateFileName, .CopyFileName, .FileSize) Then
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg10
                    Label_Title2.Text = My.Resources.MyResources.ReString_UpdateLabel2

                    'Run installer
                    Dim exProc As Process = Process.Start(.CopyFileName)
                    ' The installer is started but not waited on. After a one-second pause that
                    ' keeps pumping messages, the Process handle is released while the installer
                    ' keeps running.
                    ProcessWait(1000)
                    exProc.Close()
                    exProc.Dispose()
                    ' Setting OFF here means that, when Load resumes, the completion and cleanup
                    ' branch does not run.
                    UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_OFF
                    Me.Close()
                    Application.Exit()
                Else
                    Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg16
                    Ctr_UpdateModuleUtility = False
                End If


            End With
        Catch myException As Exception
            Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg16
            Ctr_UpdateModuleUtility = False
        End Try


    End Function
    ''' <summary>
    ''' Download the update file over HTTP
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Copy_SaverFile(ByVal MasterFileName As String, ByVal CopyFileName As String, ByVal FileSize As Integer) As Boolean

        ' The request and GetResponse sit outside this method's Try. A bad address or an HTTP
        ' error therefore propagates to the calling Ctr_UpdateModule function, which reports it
        ' through its own Catch.
        Dim MreqHttp As System.Net.HttpWebRequest = System.Net.WebRequest.Create(MasterFileName)

        'Set the proxy server
        Copy_SaverFile = True
        ' The proxy comes from application settings. OFF connects directly, DEFAULT uses the
        ' system proxy, and SETTING builds "address:port" from the stored values. Any other type
        ' leaves the request's default proxy in place.
        Dim ProxyInfor = AppSettingInfor.ProxyCtr

        Select Case ProxyInfor.Type
            Case PROXY_TYPE.PROXY_OFF
                MreqHttp.Proxy = Nothing
            Case PROXY_TYPE.PROXY_DEFAULT
                MreqHttp.Proxy = System.Net.WebRequest.GetSystemWebProxy
            Case PROXY_TYPE.PROXY_SETTING
                Dim proxy1 As System.Net.WebProxy
                proxy1 = New System.Net.WebProxy(ProxyInfor.Address & ":" & ProxyInfor.Port)
                ' Credentials are attached only when both the name and the password are non-empty.
                ' If only one is set, the proxy is used without authentication.
                If (ProxyInfor.Name <> "") And (ProxyInfor.Password <> "") Then
                    proxy1.Credentials = New System.Net.NetworkCredential(ProxyInfor.Name, ProxyInfor.Password)
                End If
                MreqHttp.Proxy = proxy1
            Case Else
        End Select

        ' The whole body is collected in memory in dataBuf and written to disk only after the read
        ' loop ends.
        Dim Mresponse As System.Net.HttpWebResponse = MreqHttp.GetResponse()
        Dim Mstream As Stream = Mresponse.GetResponseStream()
        Dim ReadTotal As Integer = 0
        Dim ReadSize As Integer
        Dim readBuf As Byte()
        Dim dataBuf As Byte() = {}



        '初期化
        Progress_FileGet.Value = 0
        Progress_Update.Value = 0
        Label_GetCount.Text = Progress_FileGet.Value.ToString & "%"
        Label_SetCount.Text = Progress_Update.Value.ToString & "%"
        Try
            Do
                ' A fresh 32768-byte buffer is allocated each pass, because the previous one may
                ' have been shrunk by ReDim Preserve.
                readBuf = New Byte(GET_PACKET_SIZE) {}
                'Configure a time-out
                Mstream.ReadTimeout = 15000

                ' Read can return fewer bytes than requested. A return of 0 means the end of the
                ' stream, and that ends the loop. Each call may wait up to the 15-second
                ' ReadTimeout.
                ReadSize = Mstream.Read(readBuf, 0, readBuf.Length)
                'If one packet can not read all of the data
                '32-kb packets
                If ReadSize > 0 Then
                    ' dataBuf grows to exactly ReadTotal + ReadSize bytes. For example, after
                    ' 32768 bytes a read of 1000 resizes it to 33768 elements, upper bound 33767.
                    ReDim Preserve dataBuf(ReadTotal + ReadSize - 1)
                    If ReadSize <> readBuf.Length Then
                        ' CopyTo copies the entire source array. readBuf is therefore trimmed to
                        ' the bytes actually read, or the copy would overrun dataBuf and pull in
                        ' stale bytes.
                        ReDim Preserve readBuf(ReadSize - 1)
                    End If
                    readBuf.CopyTo(dataBuf, ReadTotal)
                    ReadTotal += ReadSize
                End If

                'Processing bar
                Progress_FileGet.Value = ReadTotal / FileSize * 100
                Label_GetCount.Text = Progress_FileGet.Value.ToString & "%"
                ' Cancel is checked once per packet. Cancelling returns False, but the bytes
                ' already read are still written to CopyFileName below.
                If CancelFlag = True Then
                    Copy_SaverFile = False
                    Exit Do
                End If
                ' Pumping messages here is what lets the Cancel button click run and set
                ' CancelFlag during the download.
                Application.DoEvents()

            Loop While ReadSize > 0

        Catch myException As Exception

            ' Err.Description reports the same exception as myException. After the message, the
            ' Finally block still closes the stream and the response.
            MessageBox.Show(Err.Description, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Copy_SaverFile = False
        Finally
            Mstream.Close()
            Mstream.Dispose()
            Mresponse.Close()
        End Try


        ' FileMode.Create overwrites any existing file of the same name. An exception from opening
        ' the file is not inside this Try and goes to the caller.
        Dim afs As New FileStream(CopyFileName, FileMode.Create, FileAccess.Write)
        Try
            afs.Write(dataBuf, 0, dataBuf.Length)
        Catch myException As Exception
            MessageBox.Show(Err.Description, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Copy_SaverFile = False

        Finally
            afs.Dispose()
        End Try
        ProcessWait(1000)

    End Function

    ''' <summary>
    ''' Forces the display into its finished state whatever values the steps left behind: both
    ''' counters read 100%, and both bars are filled and set to continuous style.
    ''' </summary>
    Public Sub UpDate_Comp()
        Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateComp
        Label_Title1.Text = My.Resources.MyResources.ReString_UpdateLabel1
        Label_Title2.Text = My.Resources.MyResources.ReString_UpdateLabel2

        Label_GetCount.Text = "100%"
        Label_SetCount.Text = "100%"

        ' The style is switched back because a bar in Marquee style does not display its Value.
        With Progress_FileGet
            If .Value <> .Maximum Then
                .Style = ProgressBarStyle.Continuous
                .Value = .Maximum
            End If
        End With

        ' The Progress_Update range is reset to 0–100 before filling, because it is the bar that
        ' Read_DownloadFile and Wait_ReConnect reconfigure.
        With Progress_Update
            If .Value <> .Maximum Then
                .Style = ProgressBarStyle.Continuous
                .Minimum = 0
                .Maximum = 100
                .Value = .Maximum
            End If
        End With


    End Sub
    ''' <summary>
    ''' Wait for the specified time
    ''' </summary>
    ''' <param name="WaitTime">Wait time (msec)</param>
    ''' <remarks></remarks>
    Private Sub ProcessWait(ByVal WaitTime As Integer)
        ' Busy-waits on the wall clock while pumping messages, so the UI stays responsive during
        ' the pause. The condition is tested after each pass, so at least one DoEvents always
        ' runs.
        Dim StartDate As Date = Now()
        Dim nowDate As Date
        Dim tm As TimeSpan

        ' The loop exits on the first check where more than WaitTime milliseconds have elapsed.
        ' For WaitTime 500 it runs until the elapsed time exceeds 500.
        Do
            Application.DoEvents()
            nowDate = Now()
            tm = nowDate - StartDate

        Loop While tm.TotalMilliseconds <= WaitTime

    End Sub
    ''' <summary>
    ''' This only raises the flag, and only Copy_SaverFile's read loop acts on it. Disabling the
    ''' button stops repeated clicks.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Button_Cancel.Click
        CancelFlag = True
        Button_Cancel.Enabled = False
    End Sub
    ''' <summary>
    ''' 書込み開始のｺﾏﾝﾄﾞ処理
    ''' (DV Command)
    ''' </summary>
    ''' <returns></returns>
    Private Function Download_Start() As Boolean

        ' A non-zero return from CommandCtr_String means the DV command failed. In that case the
        ' device is left open and the result stays False.
        Download_Start = False

        'DV Command
        If USBCtr.CommandCtr_String("DV", _
                                     Response, _
                                     Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                     Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD_DV) = 0 Then

            '(Device close）
            USBCtr.USB_ConnectControl(Class_USBCtr.DEVICECTR_TYPE.DEVICE_CLOSE)
            ' After DV the device drops off USB. The local handle is closed and the code sleeps
            ' five seconds before polling begins.
            Thread.Sleep(5000)

            'USB断　チェック
            Dim USBStatus As frm_Main.USBCONNECT_TYPE

            ' Polls every WAIT_TIME ms and returns only once frm_Main.USB_ConnectCheck reports
            ' anything other than USB_NONE_CONNECT. The loop has no other exit.
            Do
                ''wait time
                Thread.Sleep(WAIT_TIME)
                Application.DoEvents()
                'USBstatus Check
                USBStatus = frm_Main.USB_ConnectCheck(False)
            Loop While USBStatus = frm_Main.USBCONNECT_TYPE.USB_NONE_CONNECT

            ' Reaching this line means the device is visible on USB again, so the DV step counts
            ' as successful.
            Download_Start = True

        End If

    End Function
    ''' <summary>
    ''' 全エリア削除コマンド
    ''' (DEN,DR Command)
    ''' </summary>
    ''' <returns></returns>
    Private Function Req_AreaErace() As Boolean

        '応答メッセージデータ　チェック
        Dim ReqResult As Long
        ' Starts at IDLE so that a DEN that fails yields False only through ReqResult.
        Dim DLStatus As DLPRO_STATUS = DLPRO_STATUS.DLSTA_IDLE

        With USBCtr
            'DEN Command
            ReqResult = .CommandCtr_String("DEN", _
                                             Response, _
                                             Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                             Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
            ' The status byte is read from the shared Response filled by the command just sent.
            ' While it reads BUSY, DR is sent every WAIT_TIME ms to refresh Response.
            If ReqResult = 0 Then
                'response  Data　status
                DLStatus = DLStatusChk()

                'Completion is waiting for the status
                Do While DLStatus = DLPRO_STATUS.DLSTA_BUSY

                    'WAIT_TIME msec wait
                    Thread.Sleep(WAIT_TIME)
                    ' DoEvents after each sleep keeps the form painting during the erase.
                    ' End_Download and Set_DownloadData do not pump messages in their loops.
                    Application.DoEvents()

                    'DR Command
                    ReqResult = .CommandCtr_String("DR", _
                                                     Response, _
                                                     Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                                     Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
                    If ReqResult <> 0 Then
                        Exit Do
                    End If


                    'response  Data　status
                    DLStatus = DLStatusChk()

                Loop
            End If
        End With

        ' Success needs both conditions: the last command returned 0 and the final status is IDLE.
        ' FAILURE, an unknown status byte, or a failed DR all give False.
        Req_AreaErace = (ReqResult = 0) And (DLStatus = DLPRO_STATUS.DLSTA_IDLE)

    End Function
    ''' <summary>
    ''' Read download file
    ''' </summary>
    ''' <param name="DownloadFIle">ダウンロードするファイル名</param>
    ''' <remarks></remarks>
    Private Function Read_DownloadFile(ByVal DownloadFIle As String) As Boolean

        '書込みファイルの読み込み
        Dim sr As New StreamReader(DownloadFIle, System.Text.Encoding.GetEncoding("Shift_JIS"))
        ' The whole file is read at once in Shift_JIS and split on CRLF, one command line per
        ' element. A trailing CRLF leaves an empty last element.
        Dim mstr As String = sr.ReadToEnd()
        '書込むデータの配列
        Dim Data() As String
        'Write data by line
        Data = Split(mstr, vbCrLf)
        sr.Close()

        Dim loopc As Integer
        Dim ReqResult As Boolean
        With USBCtr
            Try
                ' The range is fixed at 0–100 and set as a percentage of lines processed. For
                ' example, line index 125 of 250 gives 50.
                Progress_Update.Minimum = 0
                Progress_Update.Maximum = 100

                For loopc = 0 To Data.Length - 1
                    '処理状況　表示
                    Progress_Update.Value = (loopc / Data.Length) * 100
                    Label_SetCount.Text = Progress_Update.Value.ToString("D") & "%"
                    Application.DoEvents()
                    ''放出する
                    If Data(loopc) <> "" Then
                        Dim ControllCode As String = Data(loopc).Substring(0, 1)
                        'Header fields
                        Select Case ControllCode
                            ' Boot lines are not sent to the device but count as success. User,
                            ' font and image lines all go through Set_DownloadData.
                            Case HEADER_BOOT
                                ReqResult = True
                            Case HEADER_USER
                                ReqResult = Set_DownloadData(Data(loopc))
                                'font data
                            Case HEADER_FONT
                                ReqResult = Set_DownloadData(Data(loopc))
                                'Image data
                            Case HEADER_IMAGE
                                ReqResult = Set_DownloadData(Data(loopc))
                        End Select

                    End If


                    ' The first line that fails stops the transfer, and its False is returned,
                    ' which ends the firmware sequence.
                    If ReqResult = False Then
                        Exit For
                    End If
                Next
            Catch myException As Exception
                ' This also catches exceptions thrown inside Set_DownloadData, such as a malformed
                ' hex pair in a line.
                MessageBox.Show(Err.Description, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ReqResult = False
            End Try


        End With
        Return ReqResult

    End Function
    ''' <summary>
    ''' 書込み終了のｺﾏﾝﾄﾞ処理
    ''' (DD Command)
    ''' </summary>
    ''' <returns></returns>
    Private Function End_Download() As Boolean

        '応答メッセージデータ　チェック
        Dim ReqResult As Long
        ' Same pattern as Req_AreaErace with DD as the first command. It polls DR every WAIT_TIME
        ' ms while the status reads BUSY, but without pumping messages.
        Dim DLStatus As DLPRO_STATUS = DLPRO_STATUS.DLSTA_IDLE

        With USBCtr

            'DD Command
            ReqResult = .CommandCtr_String("DD", _
                                             Response, _
                                             Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                             Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
            If ReqResult = 0 Then

                'status wait
                DLStatus = DLStatusChk()

                'Completion is waiting for the status
                Do While DLStatus = DLPRO_STATUS.DLSTA_BUSY

                    'WAIT_TIME msec wait
                    Thread.Sleep(WAIT_TIME)


                    'DR Command
                    ReqResult = .CommandCtr_String("DR", _
                                                     Response, _
                                                     Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                                     Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
                    If ReqResult <> 0 Then
                        Exit Do
                    End If


                    'status wait
                    DLStatus = DLStatusChk()

                Loop
            End If
        End With

        ' True only when the last command returned 0 and the device reports IDLE.
        End_Download = (ReqResult = 0) And (DLStatus = DLPRO_STATUS.DLSTA_IDLE)

    End Function
    ''' <summary>
    ''' Reboot
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Shutdown_System() As Boolean

        'ドライバー削除　待ち時間
        Thread.Sleep(WAIT_TIME)

        'システムシャットダウン
        Shutdown_System = (USBCtr.CommandCtr_String("DN", _
                                     Response, _
                                     Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                     Class_USBCtr.CMD_TYPE.CMD_NORMAL) = 0)

    End Function
    ''' <summary>
    ''' Wait for restart
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Wait_ReConnect() As Boolean

        ' Always returns True: the reconnect wait is delegated to frm_Main.Wait_Restart, and
        ' nothing it does is checked here.
        Wait_ReConnect = True

        'Reboot
        Label_UpdateMsg.Text = My.Resources.MyResources.ReString_UpdateMsg18
        ' Marquee style shows indeterminate activity during the reboot, since there is no
        ' measurable progress to report.
        Progress_Update.Style = ProgressBarStyle.Marquee
        Progress_Update.Value = 100

        'Switching-off standby (sec)
        Thread.Sleep(3000)

        'Reboot wait
        frm_Main.Wait_Restart()

        ' Restored so that UpDate_Comp and later steps can show a normal fill.
        Progress_Update.Style = ProgressBarStyle.Continuous

    End Function
    ''' <summary>
    ''' Writing one line in the command
    ''' </summary>
    ''' <param name="DLData">Writing data string</param>
    ''' <returns></returns>
    Private Function Set_DownloadData(ByVal DLData As String) As Boolean

        '放出
        Dim ReqResult As Long = 0

        ' Left at its default of 0 when the command fails. That is harmless, because the result
        ' also requires ReqResult = 0.
        Dim DLStatus As DLPRO_STATUS

        '放出　コマンド
        With Command
            ' Command and Response are shared buffers. Command is rebuilt in full for every line,
            ' and Response is overwritten by each reply, which DLStatusChk reads.
            .Length = 0
            ' Layout of a data line: character 0 is the header letter, character 1 selects the
            ' prefix, and the rest is hex pairs.
            Dim ControllCode As String = DLData.Substring(1, 1)

            'Write the header
            If ControllCode = CTRCODE_ADRESS Then
                ' If the second character is neither "A" nor "P", Data(0) and Data(1) keep
                ' whatever the previous command left there.
                .Data(0) = &H44
                .Data(1) = &H41
            ElseIf ControllCode = CTRCODE_PROGRAM Then
                .Data(0) = &H44
                .Data(1) = &H50

            End If

            .Length = 2
            ' Each pair of hex digits becomes one byte after the two-byte prefix. For example,
            ' "UA0010FF" yields the prefix followed by 00, 10 and FF, for a Length of 5.
            For loopc As Integer = 2 To DLData.Length - 1 Step 2
                ' An odd number of hex digits makes Substring throw on the last single digit. That
                ' exception is caught in Read_DownloadFile.
                .Data(.Length) = CByte("&H" & DLData.Substring(loopc, 2))
                .Length += 1
            Next
        End With
        If Command.Length <> 0 Then

            With USBCtr
                ReqResult = .CommandCtr_Binary(Command, _
                                                 Response, _
                                                 Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                                 Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
                ' BUSY status is polled with DR every WAIT_TIME ms until the device reports
                ' something else or a command fails.
                If ReqResult = 0 Then

                    'response　Data　状態チェック
                    DLStatus = DLStatusChk()

                    'Completion is waiting for the status
                    Do While DLStatus = DLPRO_STATUS.DLSTA_BUSY

                        'WAIT_TIME msec wait
                        Thread.Sleep(WAIT_TIME)


                        'DR Command
                        ReqResult = .CommandCtr_String("DR", _
                                                         Response, _
                                                         Class_USBCtr.ERROR_TYPE.ERR_CHECK, _
                                                         Class_USBCtr.CMD_TYPE.CMD_DOWNLOAD)
                        If ReqResult <> 0 Then
                            Exit Do
                        End If

                        'response　Data　状態チェック
                        DLStatus = DLStatusChk()

                    Loop

                End If
            End With
        End If
        ' One line succeeds only if the binary command and every DR poll returned 0 and the final
        ' status is IDLE.
        Set_DownloadData = (ReqResult = 0) And (DLStatus = DLPRO_STATUS.DLSTA_IDLE)
    End Function
    ''' <summary>
    ''' Response data status check
    ''' </summary>
    ''' <returns></returns>
    Private Function DLStatusChk() As DLPRO_STATUS

        'status　Data
        'IDLE
        Select Case Response.Data(5)
            ' The status sits at offset 5 of the shared Response buffer, so this must be called
            ' right after the command whose reply it checks.
            Case DLPRO_STATUS.DLSTA_IDLE
                DLStatusChk = DLPRO_STATUS.DLSTA_IDLE
                'BUSY
            Case DLPRO_STATUS.DLSTA_BUSY
                DLStatusChk = DLPRO_STATUS.DLSTA_BUSY
                'FAILURE
            Case DLPRO_STATUS.DLSTA_FAILURE
                DLStatusChk = DLPRO_STATUS.DLSTA_FAILURE
            ' Any byte other than the three known codes is reported as FAILURE, which every caller
            ' treats as an unsuccessful step.
            Case Else
                DLStatusChk = DLPRO_STATUS.DLSTA_FAILURE
        End Select

    End Function

End Class
