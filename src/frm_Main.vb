Option Compare Text

Imports Microsoft.Win32
Imports System.IO
Imports System.Management
Imports System.Net.NetworkInformation

Partial Public Class frm_Main

#Region " フォーム内部定数定義 "

    ''' <summary>
    ''' Runs a desktop front end for a USB-connected device: the constructor picks the UI culture
    ''' from the command line, and Load sets up paths, registry-backed settings, command-line
    ''' options and a single-instance check, then wires the three buttons and allocates the shared
    ''' USB command and response buffers. A timer polls the device through USB_ConnectCheck while
    ''' WorkStatus is WORK_OFF, and reflects each change of status in the buttons, the status text
    ''' and the picture. A button click stops polling, sets WorkStatus to WORK_ON and runs a
    ''' numbered command sequence that fills the shared model, country and monitor fields. It then
    ''' opens the information dialog or the chain of update forms, sends RT0 and resumes polling.
    ''' Proxy settings are read from the current-user registry at load and written back when the
    ''' form is disposed, with the password passed through PasswordCryptogram in both directions.
    ''' </summary>
    Private Enum BUTTON_TYPE
        BUTTON_INFORMATION = 0
        BUTTON_UPDATE
        BUTTON_END
        MAX_BUTTON
    End Enum

    Private Enum WORK_STATUS
        WORK_OFF = 0
        WORK_ON
    End Enum

    ' USB接続状態 ; 定義
    Public Enum USBCONNECT_TYPE
        ''' <summary>
        ''' Also the value USB_ConnectCheck returns when opening the device or the ST status query
        ''' fails, so "not connected" covers both no device and a failed exchange.
        ''' </summary>
        USB_NONE_CONNECT = 0    'USB未接続
        USB_CONNECT_IDLE        'USB正常
        USB_CONNECT_BUSY        'USBビジィ
        USB_CONNECT_ERROR       'USBエラー
        ''' <summary>
        ''' The timer handler shows this with the same text, image and enabled buttons as
        ''' USB_CONNECT_IDLE, so the user cannot tell the two apart.
        ''' </summary>
        USB_CONNECT_WARNING
        USB_CONNECT_BOOT        'USBブート
    End Enum

#End Region

#Region " Windows フォーム デザイナー用変数 "

    ''' <summary>
    ''' Filled in Load in BUTTON_TYPE order, so each button's index is also its Tag and maps
    ''' straight back to a BUTTON_TYPE in WorkButton_Click.
    ''' </summary>
    Private WorkButton() As Button

    ''' <summary>
    ''' While WORK_ON, IntervalTimer_Tick skips the USB poll, so a status query cannot run in the
    ''' middle of a command sequence or an update.
    ''' </summary>
    Private WorkStatus As WORK_STATUS = WORK_STATUS.WORK_OFF
    ''' <summary>
    ''' Last status shown on screen; the timer updates the controls only when a new poll result
    ''' differs from this value.
    ''' </summary>
    Private USBConnectStatus As USBCONNECT_TYPE = USBCONNECT_TYPE.USB_NONE_CONNECT

    Public Sub New()

        ' Scanned before InitializeComponent so that the culture is already set when the designer
        ' code loads the localized resources.
        Dim cmdArguLanguage() As String = Environment.GetCommandLineArgs

        Dim idxBuff As Integer

        ' Index 0 is the program path, so scanning starts at 1. Each match is a case-insensitive
        ' substring test, and the loop does not stop at a match, so when several language options
        ' are given the last one wins.
        For idxBuff = 1 To cmdArguLanguage.Length - 1
            If (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_ENGLISH, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            ElseIf (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_JAPANESE, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("ja")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            ElseIf (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_GERMAN, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("de")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            ElseIf (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_SPANISH, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("es")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            ElseIf (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_FRENCH, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("fr")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            ElseIf (0 <> InStr(cmdArguLanguage(idxBuff), CMDLINE_ITALIAN, CompareMethod.Text)) Then
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("it")
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture
            End If
        Next

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#End Region

#Region " フォームの処理 "

    Private Sub frm_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ProcBuff As Process

        Dim cmdArguments() As String
        Dim idxBuff As Integer
        ' Read from the running assembly's file, so the version string and file name below follow
        ' the built executable.
        Dim verInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

        ImageTempPath = Path.GetTempPath + IMAGE_TEMP_FOLDER
        UpdateTempPath = Path.GetTempPath + UPDATE_TEMP_FOLDER
        ' Default update server, used unless a command-line argument matching CMDLINE_SAVER
        ' replaces it below.
        UpdateSaver = "http://www.torvonex.co.jp"
        UpdateFolder = UPDATE_FOLDER
        AppTitle = My.Resources.MyResources.ReString_C4000Title

        PictureImage.Image = My.Resources.C4000_CommOff


        '--- タイトルバーの設定 ---
        Me.Text = AppTitle
        '--- バージョン情報 ---
        AppVersion = verInfo.ProductMajorPart & "." & verInfo.ProductMinorPart.ToString("D2") & "." & verInfo.ProductBuildPart.ToString("D2")
        '--- アプリケーション名称 ---
        AppPath = Application.StartupPath
        AppFileName = verInfo.OriginalFilename


        '--- 起動情報-読み込み ---
        Call Get_RegistryValue()
        '--- プロキシ情報-読み込み ---
        Call Ctr_AppSettingInfor(FILE_CTR_FLAG.FILE_READ)

        '区切り文字列定義
        Separator = ","

        '--- コマンドラインのチェック ---
        cmdArguments = System.Environment.GetCommandLineArgs()

        ' The same kind of substring test as in the constructor, but each argument is checked
        ' against the options in order and only the first matching option applies to it.
        For idxBuff = 1 To cmdArguments.Length - 1
            If (0 <> InStr(cmdArguments(idxBuff), CMDLINE_DEBUG, CompareMethod.Text)) Then
                DebugMode = True
            ElseIf (0 <> InStr(cmdArguments(idxBuff), CMDLINE_UPDATE, CompareMethod.Text)) Then
                UpdateCompletion = True
            ElseIf (0 <> InStr(cmdArguments(idxBuff), CMDLINE_SAVER, CompareMethod.Text)) Then
                ' InStr returns the 1-based position of "=", and using it as the 0-based Substring
                ' start takes the text just after it; for "x=abc", InStr gives 2 and Substring(2)
                ' gives "abc". With no "=", InStr is 0 and the whole argument is kept.
                UpdateSaver = cmdArguments(idxBuff).Substring(InStr(cmdArguments(idxBuff), "="))
            ElseIf (0 <> InStr(cmdArguments(idxBuff), CMDLINE_FOLDER, CompareMethod.Text)) Then
                UpdateFolder = cmdArguments(idxBuff).Substring(InStr(cmdArguments(idxBuff), "="))
            End If
        Next

        ProcBuff = Process.GetCurrentProcess()
        ' Counts processes that share this process name, including this one, so a second copy ends
        ' at once with End, before any button or buffer setup.
        If (1 < Process.GetProcessesByName(ProcBuff.ProcessName).Length) Then
            End
        End If

        '--- ボタンイベント初期化 ---
        WorkButton = {Button_Infor, Button_Update, Button_End}
        ' MAX_BUTTON is the count of the enum members before it (3), which matches the three
        ' buttons in WorkButton.
        For idxBuff = 0 To BUTTON_TYPE.MAX_BUTTON - 1
            AddHandler WorkButton(idxBuff).Click, AddressOf Me.WorkButton_Click
            WorkButton(idxBuff).Tag = idxBuff
        Next

        '--- USB用メモリ確保 ---
        Command.Data = New Byte(Class_USBCtr.MAX_CMDBUF_SIZE) {}
        ' A VB array bound is the upper index, so each buffer holds one byte more than the
        ' constant, for example indexes 0 to MAX_RESBUF_SIZE.
        Response.Data = New Byte(Class_USBCtr.MAX_RESBUF_SIZE) {}

        '--- USB接続情報確認 ---
        IntervalTimer_Tick(Nothing, Nothing)

        '--- 機種情報初期化 ---
        ModelList.Visible = False



        ' Shown explicitly so the main window is visible behind the modal form that may follow,
        ' since Load runs before the form first appears.
        Me.Show()


        ' Set by the CMDLINE_UPDATE argument, so after a restart the update-completion form opens
        ' first, with Cancel disabled so it cannot be skipped.
        If (True = UpdateCompletion) Then
            Dim Update4Form As New frm_Update4
            Update4Form.UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_ON
            Update4Form.Button_Cancel.Enabled = False
            Update4Form.ShowDialog()
            Update4Form.Dispose()

            ' USBConnectStatus was set by the timer call made earlier in Load, so RT0 is sent only
            ' when that first poll found a device.
            If (USBConnectStatus <> USBCONNECT_TYPE.USB_NONE_CONNECT) Then
                USBCtr.CommandCtr_String("RT0", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                WorkStatus = WORK_STATUS.WORK_OFF
            End If
        End If

    End Sub

    ' メイン・ウィンドウが閉じるとき
    Private Sub frm_Main_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        '--- プロキシ情報-書き出し ---
        Call Ctr_AppSettingInfor(FILE_CTR_FLAG.FILE_WRITE)
        ' Drops the form's reference to the shared USB controller after the settings are saved.
        USBCtr = Nothing

    End Sub

    Private Sub WorkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim TargetBtn As frm_Main.BUTTON_TYPE
        Dim COMM_EXEC_STATUS As Long
        Dim CommStep As Integer = 0

        ' Stops polling so no ST query runs between the steps below; every path through this
        ' handler turns the timer back on at the end.
        IntervalTimer.Enabled = False

        TargetBtn = CType(CInt(DirectCast(sender, Button).Tag), BUTTON_TYPE)

        If (BUTTON_TYPE.BUTTON_END <> TargetBtn) Then

            WorkStatus = WORK_STATUS.WORK_ON

            ' Defaults set before the sequence, so these values stay in force if a query step
            ' fails before it overwrites them.
            ModelType = MODEL_CODE.MODEL_C4000
            DestinationCountry = DESTINATION_COUNTRY.COUNTRY_USA

            With USBCtr
                ' A step machine: each pass runs step CommStep, moves on by one when
                ' COMM_EXEC_STATUS is 0, and jumps to 7 (the end) on any error. Steps 2, 4 and 6
                ' send nothing, so they carry forward the 0 left by the step before them.
                While 1
                    Select Case (CommStep)
                        Case 0
                            COMM_EXEC_STATUS = .CommandCtr_String("RT1", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                        Case 1
                            COMM_EXEC_STATUS = .CommandCtr_String("MN", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                        Case 2
                            ModelType = MODEL_CODE.MODEL_C4000
                        Case 3
                            '--- 販売国の問い合わせ ---
                            If (BUTTON_TYPE.BUTTON_UPDATE <> TargetBtn) Then
                                COMM_EXEC_STATUS = .CommandCtr_String("SAr", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                            Else
                                ' The Update button skips the country and FTr queries: CommStep
                                ' goes from 3 to 6, the success check below adds 1, and 7 ends the
                                ' loop.
                                CommStep += 3
                            End If
                        Case 4
                            ResString = .Binary2String(Response)
                            ' Depends on step 3 having just put the SAr reply into Response; the
                            ' reply text is converted to an integer and cast to the enum.
                            DestinationCountry = CType(CInt(ResString), DESTINATION_COUNTRY)
                        Case 5
                            COMM_EXEC_STATUS = .CommandCtr_String("FTr", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                        Case 6
                            ResString = .Binary2String(Response)
                            ftcdMonitor = CType(CInt(ResString), FT_CD_CTR)
                    End Select

                    If (0 = COMM_EXEC_STATUS) Then
                        CommStep += 1
                    Else
                        ' Any failure ends the sequence, but the dialog or update below still
                        ' runs, using whatever fields were filled before the failing step.
                        CommStep = 7
                    End If

                    If (7 <= CommStep) Then
                        Exit While
                    End If
                End While
            End With

            ' Both choices open modal forms, so control returns here only after the user closes
            ' them.
            Select Case (TargetBtn)
                Case BUTTON_TYPE.BUTTON_INFORMATION
                    Dim frmModelInfor As frm_ModelInformation = New frm_ModelInformation
                    frmModelInfor.ShowDialog()
                    frmModelInfor.Dispose()
                Case BUTTON_TYPE.BUTTON_UPDATE
                    Call Ctr_Update()
            End Select

            ' Sent after the information dialog or the update is finished, on both paths, and
            ' WorkStatus returns to WORK_OFF so the timer polls again.
            COMM_EXEC_STATUS = USBCtr.CommandCtr_String("RT0", Response, Class_USBCtr.ERROR_TYPE.ERR_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
            WorkStatus = WORK_STATUS.WORK_OFF
        Else
            ' The End button skips the USB sequence and closes the form, which also triggers the
            ' Disposed handler that saves the proxy settings.
            Me.Close()
        End If

        IntervalTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Also called directly with Nothing arguments from Load and Wait_Restart, so it must not rely
    ''' on sender or e.
    ''' </summary>
    Private Sub IntervalTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntervalTimer.Tick

        Dim NewUSBConnectStatus As USBCONNECT_TYPE

        ' 時刻表示
        If (Status_Time.Text <> DateTime.Now.ToString("t")) Then
            Status_Date.Text = DateTime.Now.ToString("d")
            Status_Time.Text = DateTime.Now.ToString("t")
        End If

        ' Turned off during the USB exchange so a slow poll cannot cause overlapping ticks; it is
        ' turned back on at the end whether or not a poll ran.
        IntervalTimer.Enabled = False

        If (WorkStatus = WORK_STATUS.WORK_OFF) Then
            NewUSBConnectStatus = USB_ConnectCheck(True)
            If (NewUSBConnectStatus <> USBConnectStatus) Then
                USBConnectStatus = NewUSBConnectStatus
                ' Each status sets which buttons are usable: Information needs a working device
                ' (IDLE or WARNING), while Update stays available in the ERROR and BOOT states
                ' too.
                Select Case USBConnectStatus
                    Case USBCONNECT_TYPE.USB_NONE_CONNECT
                        Button_Infor.Enabled = False
                        Button_Update.Enabled = False
                        Status_USB.Text = My.Resources.MyResources.ReString_NoneConnect
                        PictureImage.Image = My.Resources.C4000_CommOff
                    Case USBCONNECT_TYPE.USB_CONNECT_IDLE
                        Button_Infor.Enabled = True
                        Button_Update.Enabled = True
                        Status_USB.Text = My.Resources.MyResources.ReString_ConnectIdle
                        PictureImage.Image = My.Resources.C4000_CommOn
                    Case USBCONNECT_TYPE.USB_CONNECT_BUSY
                        Button_Infor.Enabled = False
                        Button_Update.Enabled = False
                        Status_USB.Text = My.Resources.MyResources.ReString_ConnectBusy
                        PictureImage.Image = My.Resources.C4000_CommOn
                    Case USBCONNECT_TYPE.USB_CONNECT_ERROR
                        Button_Infor.Enabled = False
                        Button_Update.Enabled = True
                        Status_USB.Text = My.Resources.MyResources.ReString_ConnectError
                        PictureImage.Image = My.Resources.C4000_Error
                    Case USBCONNECT_TYPE.USB_CONNECT_WARNING
                        Button_Infor.Enabled = True
                        Button_Update.Enabled = True
                        Status_USB.Text = My.Resources.MyResources.ReString_ConnectIdle
                        PictureImage.Image = My.Resources.C4000_CommOn
                    Case USBCONNECT_TYPE.USB_CONNECT_BOOT
                        Button_Infor.Enabled = False
                        Button_Update.Enabled = True
                        Status_USB.Text = My.Resources.MyResources.ReString_ConnectError
                        PictureImage.Image = My.Resources.C4000_Error
                End Select
            End If
        End If

        IntervalTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Uses While (True) as a block that can be left early: any exit before a status is chosen
    ''' returns USB_NONE_CONNECT. The status byte in Response.Data(2) is tested in priority order:
    ''' busy, then REMODE, then error, then warning, and idle when no bit is set. With ModelCheck,
    ''' an idle or warning device also gets an RT0 probe, and a reply whose length is not 6 is
    ''' reported as USB_CONNECT_BOOT.
    ''' </summary>
    Public Function USB_ConnectCheck(ByVal ModelCheck As Boolean) As frm_Main.USBCONNECT_TYPE

        Dim COMM_EXEC_STATUS As Long
        Dim USBConnectType As frm_Main.USBCONNECT_TYPE

        While (True)
            With USBCtr
                USBConnectType = USBCONNECT_TYPE.USB_NONE_CONNECT

                ' A failure to open the device means no connection; the error is not raised to the
                ' caller.
                COMM_EXEC_STATUS = .USB_ConnectControl(Class_USBCtr.DEVICECTR_TYPE.DEVICE_OPEN)
                If (COMM_EXEC_STATUS <> 0) Then
                    Exit While
                End If

                ' ERR_NONE_CHECK is used here and in the RT0 probes, unlike the button sequence,
                ' which uses ERR_CHECK.
                COMM_EXEC_STATUS = .CommandCtr_String("ST", Response, Class_USBCtr.ERROR_TYPE.ERR_NONE_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                If (COMM_EXEC_STATUS <> 0) Then
                    Exit While
                End If

                If (STATUS_1.STA1_BUSY = (Response.Data(2) And STATUS_1.STA1_BUSY)) Then
                    USBConnectType = USBCONNECT_TYPE.USB_CONNECT_BUSY
                ElseIf (STATUS_1.STA1_REMODE = (Response.Data(2) And STATUS_1.STA1_REMODE)) Then
                    ' When the REMODE bit is set, RT0 is sent and the device is reported busy for
                    ' this poll. Its result is not checked, so the next tick decides the new
                    ' status.
                    COMM_EXEC_STATUS = .CommandCtr_String("RT0", Response, Class_USBCtr.ERROR_TYPE.ERR_NONE_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                    USBConnectType = USBCONNECT_TYPE.USB_CONNECT_BUSY
                ElseIf (STATUS_1.STA1_ERROR = (Response.Data(2) And STATUS_1.STA1_ERROR)) Then
                    USBConnectType = USBCONNECT_TYPE.USB_CONNECT_ERROR
                ElseIf (STATUS_1.STA1_WARNING = (Response.Data(2) And STATUS_1.STA1_WARNING)) Then
                    USBConnectType = USBCONNECT_TYPE.USB_CONNECT_WARNING
                Else
                    USBConnectType = USBCONNECT_TYPE.USB_CONNECT_IDLE
                End If

                If (ModelCheck = True) Then
                    Select Case USBConnectType
                        Case USBCONNECT_TYPE.USB_CONNECT_IDLE, USBCONNECT_TYPE.USB_CONNECT_WARNING
                            COMM_EXEC_STATUS = .CommandCtr_String("RT0", Response, Class_USBCtr.ERROR_TYPE.ERR_NONE_CHECK, Class_USBCtr.CMD_TYPE.CMD_NORMAL)
                            ' Both conditions are needed: a failed RT0 leaves the status as it
                            ' was, and only a successful reply of unexpected length marks the
                            ' device as BOOT.
                            If (0 = COMM_EXEC_STATUS) And (Response.Length <> 6) Then
                                USBConnectType = USBCONNECT_TYPE.USB_CONNECT_BOOT
                            End If
                    End Select
                End If
                Exit While
            End With
        End While
        USB_ConnectCheck = USBConnectType

    End Function

    ''' <summary>
    ''' Index 0 and 3 of the array are not used. The 64-bit or 32-bit key constants are chosen by
    ''' the OS bitness, and a missing key or a NullReferenceException while reading leaves that
    ''' item's three strings empty rather than failing.
    ''' </summary>
    Private Sub Get_RegistryValue()
        Dim regkey(3) As RegistryKey

        ' Chosen by OS bitness, not by process bitness, so the matching key-path constant is used
        ' on each kind of system.
        If (True = Environment.Is64BitOperatingSystem) Then
            regkey(1) = Registry.LocalMachine.OpenSubKey(REGISTRY_64KEY_C4000_UTILITY)
            regkey(2) = Registry.LocalMachine.OpenSubKey(REGISTRY_64KEY_C4000_MANUAL)
        Else
            regkey(1) = Registry.LocalMachine.OpenSubKey(REGISTRY_32KEY_C4000_UTILITY)
            regkey(2) = Registry.LocalMachine.OpenSubKey(REGISTRY_32KEY_C4000_MANUAL)
        End If

        With UpdateInfor(UPDATE_ITEM.ITEM_UTILITY)
            If (regkey(1) Is Nothing) Then
                .BeforeVersion = ""
                .InstPath = ""
                .InstLanguage = ""
            Else
                Try
                    .BeforeVersion = regkey(1).GetValue(REGISTRY_NAME_VERSION)
                    .InstPath = regkey(1).GetValue(REGISTRY_NAME_PATH)
                    .InstLanguage = regkey(1).GetValue(REGISTRY_NAME_LANGUAGE)
                Catch exNull As System.NullReferenceException
                    .BeforeVersion = ""
                    .InstPath = ""
                    .InstLanguage = ""
                End Try
                ' Each key is closed once its three values are read.
                regkey(1).Close()
            End If
        End With

        With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
            If (regkey(2) Is Nothing) Then
                .BeforeVersion = ""
                .InstPath = ""
                .InstLanguage = ""
            Else
                Try
                    .BeforeVersion = regkey(2).GetValue(REGISTRY_NAME_VERSION)
                    .InstPath = regkey(2).GetValue(REGISTRY_NAME_PATH)
                    .InstLanguage = regkey(2).GetValue(REGISTRY_NAME_LANGUAGE)
                Catch exNull As System.NullReferenceException
                    .BeforeVersion = ""
                    .InstPath = ""
                    .InstLanguage = ""
                End Try
                regkey(2).Close()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reads or writes the proxy settings under the current user's key. On read, a missing key or a
    ''' NullReferenceException resets every field to the defaults. On write, CreateSubKey makes the
    ''' key if it is absent. The password is stored as binary UTF-8 bytes of its PasswordCryptogram
    ''' form, and because that transform is its own inverse, applying it again on read restores the
    ''' text.
    ''' </summary>
    Private Sub Ctr_AppSettingInfor(ByVal CtrFlag As FILE_CTR_FLAG)

        Dim regkey As RegistryKey
        Dim Password(0) As Byte

        With AppSettingInfor.ProxyCtr
            Select Case CtrFlag
                Case FILE_CTR_FLAG.FILE_READ
                    If (True = Environment.Is64BitOperatingSystem) Then
                        regkey = Registry.CurrentUser.OpenSubKey(REGISTRY_64KEY_SETTING)
                    Else
                        regkey = Registry.CurrentUser.OpenSubKey(REGISTRY_32KEY_SETTING)
                    End If

                    If (regkey Is Nothing) Then
                        .Type = PROXY_TYPE.PROXY_DEFAULT
                        .Address = ""
                        .Port = ""
                        .Name = ""
                        .Password = ""
                    Else
                        Try
                            ' The stored DWORD is converted to an integer and then cast to
                            ' PROXY_TYPE.
                            .Type = CType(CInt(regkey.GetValue(REGISTRY_SETTING_TYPE)), PROXY_TYPE)
                            .Address = regkey.GetValue(REGISTRY_SETTING_ADDRESS)
                            .Port = regkey.GetValue(REGISTRY_SETTING_PORT)
                            .Name = regkey.GetValue(REGISTRY_SETTING_NAME)
                            Password = CType(regkey.GetValue(REGISTRY_SETTING_PASSWORD), Byte())
                            ' A missing password value yields Nothing from the cast, so an empty
                            ' password is used instead of decoding.
                            If (Password Is Nothing) Then
                                .Password = ""
                            Else
                                .Password = System.Text.Encoding.UTF8.GetString(Password)
                                .Password = PasswordCryptogram(.Password)
                            End If
                        Catch exNull As System.NullReferenceException
                            .Type = PROXY_TYPE.PROXY_DEFAULT
                            .Address = ""
                            .Port = ""
                            .Name = ""
                            .Password = ""
                        End Try
                        regkey.Close()
                    End If
                Case FILE_CTR_FLAG.FILE_WRITE
                    If (True = Environment.Is64BitOperatingSystem) Then
                        regkey = Registry.CurrentUser.CreateSubKey(REGISTRY_64KEY_SETTING)
                    Else
                        regkey = Registry.CurrentUser.CreateSubKey(REGISTRY_32KEY_SETTING)
                    End If

                    If (Not regkey Is Nothing) Then
                        Try
                            regkey.SetValue(REGISTRY_SETTING_TYPE, .Type, RegistryValueKind.DWord)
                            regkey.SetValue(REGISTRY_SETTING_ADDRESS, .Address, RegistryValueKind.String)
                            regkey.SetValue(REGISTRY_SETTING_PORT, .Port, RegistryValueKind.String)
                            regkey.SetValue(REGISTRY_SETTING_NAME, .Name, RegistryValueKind.String)
                            ' Encodes the in-memory field itself before converting it to bytes, so
                            ' after a write .Password holds the encoded form.
                            .Password = PasswordCryptogram(.Password)
                            Password = System.Text.Encoding.UTF8.GetBytes(.Password)
                            regkey.SetValue(REGISTRY_SETTING_PASSWORD, Password, RegistryValueKind.Binary)
                        Catch exNull As System.NullReferenceException
                        End Try
                        regkey.Close()
                    End If
            End Select

        End With

    End Sub

    ''' <summary>
    ''' XORs each character code with the matching character of a fixed key string, restarting the
    ''' key when it runs out, so running the result through again returns the input. For a key of n
    ''' characters, input character n+1 is paired with key character 1. Empty input gives an empty
    ''' string.
    ''' </summary>
    Public Function PasswordCryptogram(ByVal CryptData As String) As String
        Dim ResData As String = ""
        Dim LoopA As Integer
        Dim Index As Integer = 1

        For LoopA = 1 To CryptData.Length
            ResData &= Chr(Asc(CryptData.Substring(LoopA - 1, 1)) Xor Asc("TORVONEX CORPORATION".Substring(Index - 1, 1)))
            Index += 1
            ' Index is 1-based to match Substring(Index - 1, 1), so it resets to 1 rather than 0.
            If (Index > "TORVONEX CORPORATION".Length) Then
                Index = 1
            End If
        Next
        PasswordCryptogram = ResData

    End Function

    ' アップデートウィザード初期化
    Private Sub Ctr_Update()
        Dim idx As Integer = 0

        ' The forms below are reached only when the system reports a network; otherwise the user
        ' gets an error box and nothing changes.
        If (True = NetworkInterface.GetIsNetworkAvailable()) Then
            ' idx is the current form: Yes moves forward, No goes back and Cancel jumps to
            ' CancelExit. No on the first form makes idx -1, and the final form makes idx 4; both
            ' hit Case Else and end the loop.
            While (True)
                Select Case idx
                    Case 0
                        Dim Update1Form As New frm_Update1

                        ' 保存されている情報の読み直し
                        Call Get_RegistryValue()

                        Select Case Update1Form.ShowDialog()
                            Case DialogResult.Cancel
                                Update1Form.Dispose()
                                GoTo CancelExit
                            Case DialogResult.Yes
                                idx += 1
                            Case DialogResult.No
                                idx -= 1
                        End Select
                        Update1Form.Dispose()
                    Case 1
                        Dim Update2Form As New frm_Update2
                        Select Case Update2Form.ShowDialog()
                            Case DialogResult.Cancel
                                Update2Form.Dispose()
                                GoTo CancelExit
                            Case DialogResult.Yes
                                idx += 1
                            Case DialogResult.No
                                idx -= 1
                        End Select
                        Update2Form.Dispose()
                    Case 2
                        Dim Update3Form As New frm_Update3
                        Select Case Update3Form.ShowDialog()
                            Case DialogResult.Cancel
                                Update3Form.Dispose()
                                GoTo CancelExit
                            Case DialogResult.Yes
                                idx += 1
                            Case DialogResult.No
                                idx -= 1
                        End Select
                        Update3Form.Dispose()
                    Case 3
                        Dim Update4Form As New frm_Update4
                        ' Marks a normal run, unlike the restart path in Load, which sets
                        ' UPDATE_COMP_REQ_ON.
                        Update4Form.UpdateCompReq = UPDATE_COMP_REQ.UPDATE_COMP_REQ_OFF
                        Update4Form.ShowDialog()
                        ' Moves on no matter what this form returns, so the sequence always ends
                        ' after it.
                        idx += 1
                        Update4Form.Dispose()
                    Case Else
                        Exit While
                End Select
            End While
        Else
            MessageBox.Show(My.Resources.MyResources.ReString_UpdateMsg12, My.Resources.MyResources.ReString_UpdateLabel2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

CancelExit:

    End Sub

    ''' <summary>
    ''' Lets the caller wait for the device to come back. It closes the device and re-enables
    ''' polling, then pumps messages so the timer can run until a poll reports IDLE or WARNING. It
    ''' then blocks polling again by setting WORK_ON and stopping the timer, which leaves the caller
    ''' to restore both.
    ''' </summary>
    Public Sub Wait_Restart()

        USBCtr.USB_ConnectControl(Class_USBCtr.DEVICECTR_TYPE.DEVICE_CLOSE)
        WorkStatus = WORK_STATUS.WORK_OFF

        ' An immediate poll so the status can change before the first timer interval passes; the
        ' loop below only sees new values set by timer ticks handled inside DoEvents.
        Me.IntervalTimer_Tick(Nothing, Nothing)
        Do
            Application.DoEvents()
            '--- 起動確認 ---
        Loop Until (USBConnectStatus = USBCONNECT_TYPE.USB_CONNECT_IDLE Or _
                    USBConnectStatus = USBCONNECT_TYPE.USB_CONNECT_WARNING)

        ' Restored because the caller is still in the middle of work; this keeps later ticks from
        ' issuing ST queries.
        WorkStatus = WORK_STATUS.WORK_ON
        IntervalTimer.Enabled = False


    End Sub

#End Region

    Private Sub Menu_Manual_Click(sender As Object, e As EventArgs) Handles Menu_Manual.Click

        ' The manual's file name ends with the install language read from the registry; for
        ' example, language "en" gives the manual name plus "en.pdf" in the startup folder.
        Dim ManualPath As String = AppPath & "\" & USERS_MANUAL_NAME & UpdateInfor(UPDATE_ITEM.ITEM_UTILITY).InstLanguage & ".pdf"

        If (True = File.Exists(ManualPath)) Then
            ' Opened through the shell's association for the file type; a missing file is ignored
            ' with no message.
            System.Diagnostics.Process.Start(ManualPath)
        End If

    End Sub

    Private Sub Menu_VerInfor_Click(sender As Object, e As EventArgs) Handles Menu_VerInfor.Click
        ' Shown modally and disposed straight after, so a new instance is made for each click.
        Dim fomVersion As New frm_VersionInfor

        fomVersion.ShowDialog()
        fomVersion.Dispose()

    End Sub

End Class
