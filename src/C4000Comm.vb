' Finds a USB serial device by matching the vendor and product segments of Windows PnP device IDs,
' opens its COM port and provides raw byte send and receive on it. Open resolves the port name
' through GetTargetPort and keeps the opened port in _port, which Close, Send and Recv all use, so
' Open must succeed first; before that, their calls fail inside the Try blocks and return the
' execution error. Recv ends a read when bytes stop arriving and reports how many came rather than
' failing.
Option Compare Text

Imports System.IO.Ports         'シリアルポート通信
Imports System.Management       'PNPフォーマット

''' <summary>
''' A single SerialPort is shared by every caller, so only one device connection exists at a time.
''' </summary>
Module C4000Comm
    '################################################################################
    '#          USBコマンド制御処理
    '################################################################################
    '### スタティック変数の定義

    'エラーコード一覧
    Const SKIO_STS_SUCCESS As Long = 0                              'ステータス：成功
    '   以降のエラーコードはエラーとなります
    Const SKIO_STS_EXECUTE_ERR As Long = &H20210001                 'ステータス：実行エラー 
    Const SKIO_STS_NONE_DEVICE As Long = &H20210002                 'Error Information：指定されたドライバが見つかりません。
    Const SKIO_STS_HANDLE_ERR As Long = &H20210003                  'Error Information：ハンドルが割り当てられていません 
    Const SKIO_STS_PARAM_ERR As Long = &H20210004                   'Error Information：関数に渡す引数が不正です 
    Const SKIO_STS_MEM_ALLOC_ERR As Long = &H20210005               'Error Information：メモリの確保に失敗しました 
    Const SKIO_STS_CREATE_EVENT_ERR As Long = &H20210006            'Error Information：イベントの生成に失敗しました 
    Const SKIO_STS_WAIT_TIMEOUT As Long = &H2021000F                'Error Information：処理に失敗しました（ドライバ、OSからのレスポンスなし） 
    Const SKIO_STS_ACKNAK As Long = &H80000000                      'Error Information：処理に失敗しました（制御器からアクノレッジコードが返されない）

    '### スタティック変数の定義 (USB)
    Const TARGET_VENDOR_ID As String = "0A41"                       'ベンダーID
    Const TARGET_PRODUCT_ID As String = "7005"                      'プロダクトID

    ' ### 共有変数の定義 
    Dim _port As SerialPort
    '################################################################################
    '#メソッド名　：Open()
    '#処理概要   ：デバイスドライバをオープンし、機器と通信可能とする
    '#引数       ：なし
    '#戻り値     ：SKIO_STS_SUCCESS（成功）
    '#　　　　　　SKIO_STS_NONE_DEVICE（対象のデバイスが見つからない）
    '#　　　　　　SKIO_STS_EXECUTE_ERR（ドライバのオープンに失敗）
    '################################################################################
    Function Open() As Integer
        Dim com As String

        Try

            'ドライバのオープン
            com = GetTargetPort("VID_" & TARGET_VENDOR_ID, "PID_" & TARGET_PRODUCT_ID)
            ' A port that matches nothing is reported as no device, which is kept apart from an
            ' open failure.
            If com = "" Then
                Return SKIO_STS_NONE_DEVICE
            End If

            ' Only handshake, DTR and RTS are set; baud rate and framing stay at the SerialPort
            ' defaults.
            _port = New SerialPort()
            _port.PortName = com
            _port.Handshake = Handshake.None
            _port.DtrEnable = False
            _port.RtsEnable = False
            _port.Open()

            Return SKIO_STS_SUCCESS
        Catch ex As Exception
            'デバイスのオープン失敗
            _port = Nothing
            ' With _port cleared, later Send, Recv and Close calls throw on Nothing and return the
            ' execution error.
            Return SKIO_STS_EXECUTE_ERR
        End Try
    End Function

    '################################################################################
    '#メソッド名　：Close()
    '#処理概要   ：デバイスドライバをクローズし、機器の通信を禁止する
    '#引数       ：なし
    '#戻り値     ：SKIO_STS_SUCCESS（成功）
    '#　　　　　　SKIO_STS_EXECUTE_ERR（ドライバがオープン状態でない）
    '################################################################################
    Function Close() As Integer
        ' Any exception, including _port being Nothing when no Open succeeded, becomes the
        ' execution error.
        Try
            'シリアルポートをクローズする
            _port.Close()
            Return SKIO_STS_SUCCESS
        Catch ex As Exception
            'デバイスがオープン状態でない
            Return SKIO_STS_EXECUTE_ERR
        End Try
    End Function

    '################################################################################
    '#メソッド名　：Send()
    '#処理概要   ：デバイスへデータを送信する
    '#引数       ：buf   送信するデータ
    '#           ：len   送信するデータ数
    '　　　　　　　tout  送信タイムアウト
    '#戻り値     ：SKIO_STS_SUCCESS    成功
    '#　　　　　　SKIO_STS_EXECUTE_ERR送信失敗
    '################################################################################
    Function Send(ByRef buf As Byte(), _
                  ByRef len As Integer, _
                  Optional tout As Integer = 500) As Integer
        Try
            'データを送信する．送信不能の場合はタイムアウト．
            _port.WriteTimeout = tout
            ' WriteTimeout is in milliseconds, so the default 500 allows half a second; a timeout
            ' or a len beyond buf throws and becomes the execution error.
            _port.Write(buf, 0, len)
            Return SKIO_STS_SUCCESS
        Catch ex As Exception
            'デバイスの未接続、断線、電源OFF
            Return SKIO_STS_EXECUTE_ERR
        End Try
    End Function

    '################################################################################
    '#メソッド名　：Recv()
    '#処理概要   ：デバイスから、指定されたバイト数のデータを受信する
    '#引数       ：buf   受信したデータ
    '　　　　　　　len   受信するデータ数（受信したデータ数を返す）
    '　　　　　　　tout  受信タイムアウト時間
    '#戻り値     ：SKIO_STS_SUCCESS    成功
    '#　　　　　　SKIO_STS_EXECUTE_ERR受信失敗
    '################################################################################
    Function Recv(ByRef buf As Byte(), _
                  ByRef len As Integer, _
                  Optional tout As Integer = 500) As Integer
        Dim intIdx As Integer = 0

        Try
            ' The first byte may take up to tout milliseconds, but after each byte the timeout
            ' drops to 20 ms, so any longer pause ends the read.
            _port.ReadTimeout = tout
            'データの受信を行う
            Do While intIdx < len

                'データが存在すれば読み込む
                buf(intIdx) = _port.ReadByte()
                'データの受信を確認
                _port.ReadTimeout = 20
                ' Example: with len 4160 and a 12-byte reply, bytes 0 to 11 are stored, the 13th
                ' ReadByte times out after 20 ms, and len becomes 12.
                intIdx = intIdx + 1
            Loop

        Catch ex As TimeoutException
            'データが規定を下回った
            len = intIdx
            ' A timeout counts as success with a shorter len, or with 0 if nothing arrived, so
            ' callers must check len.
            Return SKIO_STS_SUCCESS
        Catch ex As Exception
            ' Other failures, such as a closed port or a buf shorter than len, leave len
            ' unchanged.
            Return SKIO_STS_EXECUTE_ERR
        End Try

        Return SKIO_STS_SUCCESS

    End Function

    '################################################################################
    '#メソッド名　：GetTargetPort()
    '#処理概要   ：USBデバイス一覧の中で目的のデバイスのPortを返す
    '#引数       ：vendorId(対象のベンダーID), prodctId(対象のプロダクトID)
    '#戻り値     ：ポートの名前(ex:COM3）
    '################################################################################
    Private Function GetTargetPort(ByVal vendorId As String, ByVal productId As String) As String
        '検出したシリアルポートを格納
        Dim ret As String = ""
        'マネジメントオブジェクトから、シリアルポートの一覧を取得
        Dim query As New ManagementObjectSearcher()
        ' WMI's Win32_SerialPort class lists each serial port with its PnP and device IDs.
        query.Query.QueryString = "SELECT * FROM WIN32_SerialPort"
        Dim collection As ManagementObjectCollection = query.Get()

        'ポート一覧から目的のポートを選択
        For Each m As ManagementObject In collection
            ' A port whose properties are missing throws here and is skipped.
            Try
                '対象の形式
                'PnPDeviceID USB\VID_0A41&PID_7005&MI_02\A&2EFFD82E&0&0002
                Dim spnp As String() = m.Item("PnpDeviceID").ToString.Split("\"c)
                If spnp.Length >= 2 Then
                    ' Option Compare Text makes this comparison and the ID comparisons below
                    ' case-insensitive.
                    If spnp(0) = "USB" Then
                        Dim vp As String() = spnp(1).Split("&"c)
                        If vp.Length >= 2 Then
                            If vp(0) = vendorId And vp(1) = productId Then
                                ' DeviceID carries the port name that SerialPort.PortName takes,
                                ' and the first match wins.
                                ret = m.Item("DeviceID").ToString
                                Exit For
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                'キャストに失敗した場合例外

            End Try
        Next
        ' An exception from query.Get is not caught here; it reaches Open, which returns the
        ' execution error.
        collection.Dispose()
        query.Dispose()

        '一致したポートを返す
        Return ret
    End Function
End Module
