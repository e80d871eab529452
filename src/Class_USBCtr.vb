' Wraps the serial functions of C4000Comm into command transactions with the controller.
' USB_ConnectControl opens the port and drains stale input. After that, each CommandCtr call waits
' 2 ms, sends the command, reads a two-byte ACK/NAK into the shared ReceiveBuffer and then reads
' the response into the caller's buffer, stopping at the first failed step. CommandString and
' NAKType are stored on each call so ErrorMessage can show them in a message box built from
' resource strings. ReceiveTimeout is changed by each response read and is also the ACK wait for
' the next command.
Option Compare Text

Imports System.Diagnostics.Stopwatch
Imports System.Threading.Thread

Public Class Class_USBCtr
    '################################################################################
    '##  USBコマンド制御処理
    '################################################################################
    Public Const SKIO_STS_SUCCESS As Long = 0                       'ステータス：成功
    Const SKIO_STS_EXECUTE_ERR As Long = &H20210001                 'ステータス：実行エラー 
    Const SKIO_STS_NONE_DEVICE As Long = &H20210002                 'Error Information：指定されたドライバが見つかりません。
    Const SKIO_STS_HANDLE_ERR As Long = &H20210003                  'Error Information：ハンドルが割り当てられていません 
    Const SKIO_STS_PARAM_ERR As Long = &H20210004                   'Error Information：関数に渡す引数が不正です 
    Const SKIO_STS_MEM_ALLOC_ERR As Long = &H20210005               'Error Information：メモリの確保に失敗しました 
    Const SKIO_STS_CREATE_EVENT_ERR As Long = &H20210006            'Error Information：イベントの生成に失敗しました 
    Const SKIO_STS_WAIT_TIMEOUT As Long = &H2021000F                'Error Information：処理に失敗しました（ドライバ、OSからのレスポンスなし） 
    Const SKIO_STS_ACKNAK As Long = &H80000000                      'Error Information：処理に失敗しました（制御器からアクノレッジコードが返されない）

    Const ACK_CODE As Byte = &H6                        'アクノレッジコード
    Const NONE_DEVICE As Integer = -1                   '未接続　
    Const TERGET_DRIVER As Integer = 13                 '使用するUSBドライバ(スタティック値）

    ''' <summary>
    ''' This is -1 until an Open succeeds and 0 after that; USB_ConnectControl closes the port first
    ''' whenever it is not -1.
    ''' </summary>
    Private DeviceID As Integer = NONE_DEVICE           'デバイスID

    Private TergetDriver As Integer = TERGET_DRIVER     'Skio.dllに渡すドライバ指定

    ''' <summary>
    ''' The arrays use these values as upper bounds, so the command buffer holds 65 bytes and the
    ''' receive buffer 4161.
    ''' </summary>
    Public Const MAX_CMDBUF_SIZE = 64                   '送信バッファサイズ
    Public Const MAX_RESBUF_SIZE = 4160                 '受信バッファサイズ

    ''' <summary>
    ''' Milliseconds, passed straight to the SerialPort read and write timeouts.
    ''' </summary>
    Public Const TIME_OUT = 5000&                       '受信時のタイムアウト（5秒）
    Private Const DL_TIME_OUT = 15000&                  'ダウンロード受信時のタイムアウト（15秒）

    Public CommandString As String                      '送信コマンド（デバグ用）

    Public NAKType As Byte                              'ACK/NAKコード

    ''' <summary>
    ''' Shared by the drain in USB_ConnectControl and by the ACK/NAK read; responses go into the
    ''' caller's buffer instead.
    ''' </summary>
    Public ReceiveBuffer As COMM_CODE                   '受信バッファ
    Public Structure COMM_CODE                          '送受信コード
        Dim Data() As Byte                              'データ
        ''' <summary>
        ''' Holds the bytes to send, or after a receive the number of bytes actually received.
        ''' </summary>
        Dim Length As Integer                           'データ長
    End Structure

    ''' <summary>
    ''' Every response read overwrites this with 5 or 15 seconds according to the command type, and
    ''' the next command's ACK read uses that value. After a download command the ACK wait therefore
    ''' stays at 15 s until a normal command resets it.
    ''' </summary>
    Public ReceiveTimeout As Integer = TIME_OUT         'データ受信時のタイムアウト
    Public SendTimeout As Integer = TIME_OUT           'データ送信時のタイムアウト

    Public Enum DEVICECTR_TYPE                      'デバイス制御タイプ
        DEVICE_OPEN                                     'デバイスをオープンする
        DEVICE_CLOSE                                    'デバイスをクローズする
    End Enum

    ''' <summary>
    ''' Selects both the response timeout and the response byte count: 6 for download, 5 for DV
    ''' download, and otherwise up to the full receive buffer.
    ''' </summary>
    Public Enum CMD_TYPE                            'コマンド種別
        CMD_NORMAL                                      '通常のコマンド
        CMD_DOWNLOAD                                    'DLコマンド
        CMD_DOWNLOAD_DV                                 'DLコマンド(DV)
    End Enum

    Public Enum ERROR_TYPE                          'エラーチェックの種別
        ERR_CHECK                                       'エラーチェックを行う
        ERR_NONE_CHECK                                  'エラーチェックを行わない
    End Enum

    ''' <summary>
    ''' Allocated once so Recv can store up to MAX_RESBUF_SIZE bytes in it.
    ''' </summary>
    Public Sub New()
        '受信バッファの確保
        ReceiveBuffer.Data = New Byte(MAX_RESBUF_SIZE) {}
    End Sub

    '################################################################################
    '#メソッド名　　：USB_ConnectControl
    '#処理概要      : ドライバのオープン及びクローズを行う
    '#引数          : DEVICECTR_TYPE：制御種別（DEVICE_OPEN／DEVICE_CLOSE）
    '#戻り値        : SKIO_STS_SUCCESS／上記以外はエラー
    '################################################################################
    Public Function USB_ConnectControl(ByVal USBCtrType As DEVICECTR_TYPE) As Long

        Dim lngStatus As Long = SKIO_STS_SUCCESS

        ' The close runs for both open and close requests, so reopening first drops the current
        ' port; a close request with no earlier open keeps the status at success.
        If NONE_DEVICE <> DeviceID Then
            'すでにオープン済み・・・・・・・・クローズする
            lngStatus = C4000Comm.Close()
        End If

        If DEVICECTR_TYPE.DEVICE_OPEN = USBCtrType Then
            'オープンの場合は、デバイスID取得処理実施
            lngStatus = C4000Comm.Open()

            ' If Open fails, DeviceID stays -1, so the next call skips the close.
            If SKIO_STS_SUCCESS = lngStatus Then
                '取得成功
                '　　デバイスID（：0）　・・・　ドライバ番号（0～255）
                DeviceID = 0

                'オープン後は電源投入されたままであることを前提とした処理とする
                Dim lngRetcode As Long

                ' Each pass waits 10 ms for a first byte and reads until a 20 ms gap, and the loop
                ' ends when a pass gets nothing. For example, 100 leftover bytes give one pass of
                ' 100 and then a pass of 0.
                Do
                    ReceiveBuffer.Length = MAX_RESBUF_SIZE

                    '残っている受信データを読み捨てて、
                    '受信バッファの内容をクリアする
                    lngRetcode = C4000Comm.Recv(ReceiveBuffer.Data, _
                                                ReceiveBuffer.Length, _
                                                10)

                    ' Recv reports timeouts as success, so only a non-timeout exception ends the
                    ' drain with an error.
                    If SKIO_STS_SUCCESS = lngRetcode Or SKIO_STS_WAIT_TIMEOUT = lngRetcode Then
                        '成功 or タイムアウトなら、受信を継続
                    Else
                        'タイムアウト以外のエラーならメソッドは失敗とする。
                        lngStatus = lngRetcode
                        Exit Do
                    End If
                Loop While ReceiveBuffer.Length <> 0

            End If
        End If

        ' For a close request this is the status from Close, or success if nothing was open.
        Return lngStatus
    End Function


    '################################################################################
    '#メソッド名　　：CommandCtr_String(文字コマンド)
    '#処理概要      : 文字コマンドの発行／取得を行う
    '#引数          : byval string  送信コマンド
    '　　　　　　　　 COMM_CODE          制御コマンドの実行結果（レスポンス）
    '#戻り値        : SKIO_STS_SUCCESS／上記以外はエラー
    '################################################################################
    Public Function CommandCtr_String(ByVal Command As String, _
                                      ByRef Response As COMM_CODE, _
                                      Optional ByVal ErrCheck As ERROR_TYPE = ERROR_TYPE.ERR_CHECK, _
                                      Optional ByVal CMDType As CMD_TYPE = CMD_TYPE.CMD_NORMAL) As Long
        Dim lngRetcode As Long
        Dim lngI As Integer
        Dim lngP As Integer
        Dim SendBuffer As COMM_CODE

        '送信コマンドを格納　（デバグ用）
        CommandString = Command

        '送信コードに格納
        SendBuffer.Data = New Byte(MAX_CMDBUF_SIZE) {}
        ' Each character fills one byte, so Command may have at most 65 characters to fit the
        ' 65-byte array.
        SendBuffer.Length = Command.Length

        For lngI = 0 To Command.Length - 1
            ' Asc gives the character code, so "DV" becomes the bytes 68 and 86.
            SendBuffer.Data(lngI) = Asc(Command.Substring(lngI, 1))
        Next

        lngP = 0
        lngRetcode = SKIO_STS_SUCCESS
        ' lngP steps through send, ACK/NAK and response as 0, 1 and 2; any failure sets it to 3
        ' and skips the remaining steps.
        Do
            Select Case lngP
                Case 0
                    'コマンド送信（２ｍｓ間隔で行う）
                    Dim Timer As New System.Diagnostics.Stopwatch
                    Timer.Start()
                    ' Spins while yielding the thread until at least 2 ms have passed, so sends
                    ' from consecutive commands are at least 2 ms apart.
                    While Timer.ElapsedMilliseconds < 2
                        Yield()
                    End While
                    Timer.Stop()
                    lngRetcode = CommandSendCtrl(SendBuffer)
                Case 1
                    'ACK/NAK受信処理・・・・・・・・・
                    lngRetcode = AckNakReceiveCtrl()
                Case 2
                    'レスポンス受信・・・・・・・・・・
                    lngRetcode = ResponseReceiveCtrl(Response, CMDType)
            End Select

            lngP = lngP + 1
            If SKIO_STS_SUCCESS <> lngRetcode Then
                'エラー発生
                If ERROR_TYPE.ERR_CHECK = ErrCheck Then
                    'エラーメッセージ表示
                    'DV実行時はエラーにならない制御器もあるので、そのための処理(DV未使用ならなにもしない）
                    If "DV" = Command And lngP = 3 And lngRetcode = SKIO_STS_EXECUTE_ERR Then
                        ' lngP is 3 here only when the response read failed. The "DV" match
                        ' ignores case under Option Compare Text, and the override applies only
                        ' with ERR_CHECK; with ERR_NONE_CHECK the execution error is returned.
                        lngRetcode = SKIO_STS_SUCCESS
                    Else
                        Call ErrorMessage(lngRetcode)
                    End If
                End If

                ' Ends the loop after any failure, whether or not a message was shown.
                lngP = 3    'ループを抜ける
            End If
        Loop While lngP < 3

        Return lngRetcode
    End Function

    '################################################################################
    '#メソッド名　　：CommandCtr_Binary(バイナリコマンド)
    '#処理概要      : バイナリコマンドの発行／取得を行う
    '#引数          : COMM_CODE         送信バッファ
    '　　　　　　　　 COMM_CODE         制御コマンドの実行結果（レスポンス）
    '#戻り値        : SKIO_STS_SUCCESS／上記以外はエラー
    '################################################################################
    Public Function CommandCtr_Binary(ByVal Command As COMM_CODE, _
                                      ByRef Response As COMM_CODE, _
                                      Optional ByVal ErrCheck As ERROR_TYPE = ERROR_TYPE.ERR_CHECK, _
                                      Optional ByVal CMDType As CMD_TYPE = CMD_TYPE.CMD_NORMAL) As Long
        Dim lngRetcode As Long
        Dim lngI As Integer
        Dim lngP As Integer

        '送信コマンドを文字列に変換（デバグ用）
        CommandString = ""

        ' Command.Length sets both the number of bytes sent and the debug text; Chr turns each
        ' byte back into a character for the NAK message.
        For lngI = 0 To Command.Length - 1
            CommandString &= Chr(Command.Data(lngI))
        Next

        lngP = 0
        lngRetcode = SKIO_STS_SUCCESS
        Do
            Select Case lngP
                Case 0
                    'コマンド送信（２ｍｓ間隔で行う）
                    Dim Timer As New System.Diagnostics.Stopwatch
                    Timer.Start()
                    While Timer.ElapsedMilliseconds < 2
                        Yield()
                    End While
                    Timer.Stop()
                    lngRetcode = CommandSendCtrl(Command)
                Case 1
                    'ACK / NAK 受信処理・・・・・・・・・
                    lngRetcode = AckNakReceiveCtrl()
                Case 2
                    'レスポンス受信・・・・・・・・・・
                    lngRetcode = ResponseReceiveCtrl(Response, CMDType)
            End Select

            lngP = lngP + 1
            ' Runs the same three steps as CommandCtr_String but has no DV exception, so every
            ' failure is shown when ErrCheck is ERR_CHECK.
            If SKIO_STS_SUCCESS <> lngRetcode Then
                lngP = 3    'ループを抜ける

                If ERROR_TYPE.ERR_CHECK = ErrCheck Then
                    'エラーメッセージ表示
                    Call ErrorMessage(lngRetcode)
                End If
            End If
        Loop While lngP <= 2

        Return lngRetcode

    End Function

    '################################################################################
    '#メソッド名　　：Binary2String
    '#処理概要      : バイナリコードを文字列変換する(データ部のみ)
    '#引数          : COMM_CODE     バイナリコード
    '#戻り値        : string        文字列
    '################################################################################
    Public Function Binary2String(ByVal Response As COMM_CODE) As String
        Dim lngI As Integer
        Dim strRetcode As String = ""

        ' Starts at index 5 to skip the first five bytes; an 8-byte response yields 3 characters,
        ' and one of 5 or fewer bytes yields an empty string.
        For lngI = 5 To Response.Length - 1
            strRetcode += Chr(Response.Data(lngI))
        Next

        Return strRetcode

    End Function

    'コマンド送信処理
    Private Function CommandSendCtrl(ByRef SendBuffer As COMM_CODE) As Long
        Dim lngStatus As Long
        ' Sends SendBuffer.Length bytes, using SendTimeout as the write timeout.
        lngStatus = C4000Comm.Send(SendBuffer.Data, _
                                   SendBuffer.Length, _
                                   SendTimeout)
        Return lngStatus
    End Function

    'ACK/NAK受信処理
    Private Function AckNakReceiveCtrl() As Long
        Dim lngStatus As Long

        '受信バッファ長に2（ACK/NAKコードは２バイト)
        ReceiveBuffer.Length = 2

        ' A Recv timeout counts as success with a shorter Length, so a missing or one-byte reply
        ' is caught by the length check below as a NAK with NAKType 0.
        lngStatus = C4000Comm.Recv(ReceiveBuffer.Data, _
                                   ReceiveBuffer.Length, _
                                   ReceiveTimeout)

        ' Reset on each ACK read so that a NAK code from an earlier command is not reported with
        ' this one.
        NAKType = 0
        ' Only the first byte is checked against ACK_CODE; the second byte is kept as the NAK code
        ' only when the first is not ACK_CODE.
        If SKIO_STS_SUCCESS = lngStatus Then
            'ACKデータ取得成功
            If 2 <> ReceiveBuffer.Length Then
                'データが２バイト未満は NAK
                lngStatus = SKIO_STS_ACKNAK
            ElseIf ACK_CODE <> ReceiveBuffer.Data(0) Then
                'ACKコードがアクノレッジコード（ 06h ）ではない場合はNAK
                lngStatus = SKIO_STS_ACKNAK

                'NAKの内容を表示する
                NAKType = ReceiveBuffer.Data(1)
            End If
        End If

        Return lngStatus
    End Function

    'レスポンス受信処理
    Private Function ResponseReceiveCtrl(ByRef ReceiveBuffer As COMM_CODE, _
                                            Optional ByVal CMDType As CMD_TYPE = CMD_TYPE.CMD_NORMAL) As Long
        ' The ReceiveBuffer parameter hides the field of the same name, so data goes to the
        ' caller's Response. For normal commands its Data must hold at least 4160 bytes, or Recv
        ' fails with the execution error.
        Dim lngStatus As Long
        'CMDTypeでタイムアウト時間を変える
        If CMD_TYPE.CMD_NORMAL = CMDType Then
            ReceiveTimeout = TIME_OUT
        Else
            ReceiveTimeout = DL_TIME_OUT
        End If

        ' 受信バッファ長の設定 
        ' DLコマンドの場合はコマンド反復数の文字列も戻ってくる
        '  （DL xxxの例＝”DL 0”）
        If CMD_TYPE.CMD_DOWNLOAD = CMDType Then
            ' With a fixed count, Recv returns as soon as that many bytes arrive instead of
            ' waiting for the 20 ms gap.
            ReceiveBuffer.Length = 6
        ElseIf CMD_TYPE.CMD_DOWNLOAD_DV = CMDType Then
            ReceiveBuffer.Length = 5
        Else
            ReceiveBuffer.Length = MAX_RESBUF_SIZE
        End If

        ' Length comes back as the received count, and is 0 with a success status if nothing
        ' arrived within the timeout.
        lngStatus = C4000Comm.Recv(ReceiveBuffer.Data, _
                                   ReceiveBuffer.Length, _
                                   ReceiveTimeout)

        Return lngStatus
    End Function

    'エラーメッセージ表示処理
    Private Sub ErrorMessage(ByVal ErrCode As Long)
        Dim strErrorMSG As String       'エラーメッセージ

        ' A success code shows no message.
        If ErrCode <> SKIO_STS_SUCCESS Then
            Select Case ErrCode
                ' A NAK message adds the command text and the NAK code in hexadecimal, so 31
                ' appears as "1f".
                Case SKIO_STS_ACKNAK
                    'NAK受信
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_ACKNAK & vbCrLf _
                                & "Command=" & Me.CommandString & vbCrLf _
                                & "Command Error Information=" & Convert.ToString(NAKType, 16)
                ' Execution errors, which cover any port exception raised in C4000Comm, share the
                ' no-device message.
                Case SKIO_STS_EXECUTE_ERR
                    'デバイス関連
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_NoneDevice
                Case SKIO_STS_NONE_DEVICE
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_NoneDevice
                Case SKIO_STS_HANDLE_ERR
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_Handle
                Case SKIO_STS_PARAM_ERR
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_Paramr
                Case SKIO_STS_MEM_ALLOC_ERR
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_MemAlloc
                Case SKIO_STS_CREATE_EVENT_ERR
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_CreateEvent
                Case SKIO_STS_WAIT_TIMEOUT
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_Timeout
                ' Unknown codes are shown with their value in hexadecimal.
                Case Else
                    'その他
                    strErrorMSG = My.Resources.MyResources.ReString_Comm_Else & " (Code=" & Convert.ToString(ErrCode, 16) & ")"
            End Select
            ' The message box is modal, so the command call returns only after the user dismisses
            ' it.
            MessageBox.Show(strErrorMSG, _
                            My.Resources.MyResources.ReString_Comm_Title, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)    'エラーメッセージ
        End If

    End Sub

End Class
