' Holds the constants, enums, structures and shared variables used across the tool, plus helpers
' that pack and unpack USB command data and check user input. Command and Response are shared byte
' buffers. The CommSet_ routines write into Command.Data at Command.Length and advance it, so
' Command.Length must be set to the start position before the first field is written. The
' Change_Binary2 functions read Response.Data from an offset the caller passes in. Numbers longer
' than one byte go most-significant byte first, so the helpers reverse the byte order around their
' RtlMoveMemory copies. The Check_ functions test name, proxy address and proxy port text without
' touching any shared state.
Option Strict On
Option Explicit On
' ************************************************************************************************
' ファイル名称  : mdl_Global.vb
' 機能          : ツールユニットで用いる共通定数・変数を定義します。
' ************************************************************************************************
Imports System.Runtime.InteropServices

Public Module mdl_Global
    '-----------------------------------<定数>-----------------------------------------------
    '　入力チェック用タイマーインターバル
    Public Const INPUT_CHECK_INTERVAL As Integer = 200

    '===============<プロキシ関連>=================
    Public Const PROXY_PORTNUMBER_MAX As Integer = 65535	'最大port番号
    ''' <summary>
    ''' Check_ProxyPort accepts every value from PROXY_PORTNUMBER_MIN to PROXY_PORTNUMBER_MAX,
    ''' including both ends, so port 0 passes.
    ''' </summary>
    Public Const PROXY_PORTNUMBER_MIN As Integer = 0        '最小port番号
    ''' <summary>
    ''' -1 lies outside that range, so comparing a result with this code always tells a failure
    ''' apart from a valid port.
    ''' </summary>
    Public Const PROXY_PORT_ERR_CODE As Integer = -1        'ポート設定共通Err Code

    Public Const PRESET_COUNT_C4000 As Integer = 19         'プリセットできる件数

    '===============<コマンドライン関連>=================
    Public Const CMDLINE_DEBUG As String = "/TORVONEX"
    Public Const CMDLINE_UPDATE As String = "/UPDATE"
    ''' <summary>
    ''' Each language switch ends in a two-letter ISO 639-1 code after the equals sign, for example
    ''' /Language=de for German.
    ''' </summary>
    Public Const CMDLINE_ENGLISH As String = "/Language=en"
    Public Const CMDLINE_JAPANESE As String = "/Language=ja"
    Public Const CMDLINE_GERMAN As String = "/Language=de"
    Public Const CMDLINE_FRENCH As String = "/Language=fr"
    Public Const CMDLINE_ITALIAN As String = "/Language=it"
    Public Const CMDLINE_SPANISH As String = "/Language=es"
    Public Const CMDLINE_CHINESE As String = "/Language=zh"
    Public Const CMDLINE_SAVER As String = "/UpInfo"
    Public Const CMDLINE_FOLDER As String = "/UpFolder"

    '===============<レジストリ(32bit)-パス関連>===============
    Public Const REGISTRY_32KEY_C4000_UTILITY As String = "SOFTWARE\TORVONEX CORPORATION\C-4000\Utility"
    Public Const REGISTRY_32KEY_C4000_MANUAL As String = "SOFTWARE\TORVONEX CORPORATION\C-4000\C-4000 Manual"
    Public Const REGISTRY_32KEY_SETTING As String = "SOFTWARE\TORVONEX CORPORATION\C-4000\Setting"

    '===============<レジストリ(64bit)-パス関連>===============
    Public Const REGISTRY_64KEY_C4000_UTILITY As String = "SOFTWARE\WOW6432Node\TORVONEX CORPORATION\C-4000\Utility"
    ''' <summary>
    ''' These 64-bit paths differ from the 32-bit ones only by the WOW6432Node segment, which is
    ''' where 64-bit Windows keeps the 32-bit view of the registry.
    ''' </summary>
    Public Const REGISTRY_64KEY_C4000_MANUAL As String = "SOFTWARE\WOW6432Node\TORVONEX CORPORATION\C-4000\C-4000 Manual"
    Public Const REGISTRY_64KEY_SETTING As String = "SOFTWARE\WOW6432Node\TORVONEX CORPORATION\C-4000\Setting"

    '===============<レジストリ関連-Name>=================
    Public Const REGISTRY_NAME_PATH As String = "Path"                      'レジストリNameSting-Path
    Public Const REGISTRY_NAME_VERSION As String = "Version"                'レジストリNameSting-Version
    Public Const REGISTRY_NAME_LANGUAGE As String = "Language"              'レジストリString-Language

    ''' <summary>
    ''' One value name for each ProxyCtrInfor field, in the same order: Type, Address, Port, Name,
    ''' Password.
    ''' </summary>
    Public Const REGISTRY_SETTING_TYPE As String = "Type"                  'レジストリNameSting-ProxyType
    Public Const REGISTRY_SETTING_ADDRESS As String = "Address"             'レジストリNameSting-Address
    Public Const REGISTRY_SETTING_PORT As String = "Port"                   'レジストリNameSting-Port
    Public Const REGISTRY_SETTING_NAME As String = "Name"                   'レジストリNameSting-Name
    Public Const REGISTRY_SETTING_PASSWORD As String = "Password"           'レジストリNameSting-Password

    '===============<暗号関連>=================
    Public Const CRYPTOGRAM_PASSWORD As String = "<CRYPTOGRAM_PASSWORD>"    '暗号キー

    '===============<ソフトアップデート時のアクセス先/パス>============================
    Public Const UPDATE_SAVER As String = "http://www.updates.example"      'アップデートサーバ
    ''' <summary>
    ''' The folder has no leading or trailing slash, so any code that joins it to the server address
    ''' must add the separators.
    ''' </summary>
    Public Const UPDATE_FOLDER As String = "SoftwareUpdate/C4000"           'アップデートサーバフォルダ
    Public Const UPDATE_INFOR_FILE As String = "UpdateInformation.txt"      'アップデート情報ファイル
    Public Const UPDATE_INFOR_HEADER As String = "[Update Information]"     'アップデート情報ファイルヘッダーテキスト
    
    'アップデートファイルカテゴリー-対応アップデート情報ファイルテーブル
    Public Const UPDATE_FIRMWARE_C4000 As String = "Firmware_C4000"         'アップデートファイルカテゴリー-Firmware_C4000       
    Public Const UPDATE_WIN_MANUAL_C4000 As String = "Win_Manual_C4000"     'アップデートファイルカテゴリー-Win_Manual_C4000
    Public Const UPDATE_WIN_UTILITY As String = "Win_Utility"               'アップデートファイルカテゴリー-Win_Utility             
    Public Const UPDATE_MAC_MANUAL_C4000 As String = "Mac_Manual_C4000"     'アップデートファイルカテゴリー-Mac_Manual_C4000
    Public Const UPDATE_MAC_UTILITY As String = "Mac_Utility"               'アップデートファイルカテゴリー-Mac_Utility             

    '===============<ツール起動時にテンポラリで使用するフォルダ>==============================
    Public Const IMAGE_TEMP_FOLDER As String = "TORVONEX\C-4000\Work"              '作業フォルダ
    Public Const UPDATE_TEMP_FOLDER As String = "TORVONEX\C-4000\Update"           'アップデートフォルダ

    Public Const UPDATE_UTILITY_NAME As String = "UpdateC4000Utility.msi"        'ユーティリティインストーラ名 
    ''' <summary>
    ''' The name ends in an underscore, so further text has to be appended after it to form a
    ''' complete file name.
    ''' </summary>
    Public Const USERS_MANUAL_NAME As String = "C-4000 Utility Software Guide_"  'C4000マニュアルファイル名

    'モデルコード
    Public Enum MODEL_CODE
        ''' <summary>
        ''' This is the only member, so it has the value 0, which is also what an unassigned
        ''' ModelType holds.
        ''' </summary>
        MODEL_C4000                         'Model Code C-4000用
    End Enum

    Public Enum DESTINATION_COUNTRY
        ''' <summary>
        ''' The explicit 0 fixes the first value and the rest follow in declared order, so
        ''' COUNTRY_C4000_JAPAN is 5. An unassigned DestinationCountry therefore reads as
        ''' COUNTRY_USA.
        ''' </summary>
        COUNTRY_USA = 0                      'MC-U100 "DC2" USA用
        COUNTRY_EUROPE                       'MC-U200 EU用
        COUNTRY_JAPAN                        'MC-U300 JP用
        COUNTRY_CHINA                        'MC-U400 CN用
        COUNTRY_C4000_USA                    'MC-U500 C4000 USA用
        COUNTRY_C4000_JAPAN                  'MC-U600 C4000 JPN用
    End Enum

    Public Enum STATUS_1 As Byte
        ''' <summary>
        ''' Each member is a single bit, so a status byte is tested with And. For example, &amp;H18
        ''' has both STA1_WARNING and STA1_ERROR set, and &amp;H41 is idle with busy also set. Bits
        ''' &amp;H20 and &amp;H80 have no member.
        ''' </summary>
        STA1_BUSY       = &H1            'ビジー
        STA1_REMODE     = &H2            'リモート状態
        STA1_ADJUST     = &H4            'アジャスト実行モード
        STA1_WARNING    = &H8            '警告状態
        STA1_ERROR      = &H10           'エラー状態
        STA1_IDLE       = &H40           'アイドル
    End Enum

    Public Enum FT_CD_CTR
        ''' <summary>
        ''' An unassigned ftcdMonitor reads as FT_CD_DISABLE, because that member is 0.
        ''' </summary>
        FT_CD_DISABLE = 0
        FT_CD_ENABLE = 1
    End Enum

    Public Enum PROXY_TYPE
        ''' <summary>
        ''' PROXY_OFF is 0, so a ProxyCtrInfor whose Type has never been assigned means no proxy.
        ''' </summary>
        PROXY_OFF = 0
        PROXY_DEFAULT = 1
        PROXY_SETTING = 2
    End Enum

    Public Enum FILE_CTR_FLAG
        FILE_READ
        FILE_WRITE
    End Enum

    '　アップデートの管理番号
    Public Enum UPDATE_ITEM
        ITEM_FIRMWARE           '　Firmware
        ITEM_UTILITY            '　Utilityソフトのこと
        ITEM_C4000MANUAL        '　取扱い説明書
        ''' <summary>
        ''' MAX_ITEM is not an item but the count of items (3), because it follows the three items.
        ''' UpdateInfor is sized from it, so a new item must go before MAX_ITEM.
        ''' </summary>
        MAX_ITEM                '　アップデートの種類の数
    End Enum

    Public Enum UPDATE_INFOR_TYPE
        ''' <summary>
        ''' Values count up from UPDATE_MODULE = 0 to UPDATE_OPTION = 8 in declared order, so
        ''' inserting a member shifts every later value.
        ''' </summary>
        UPDATE_MODULE
        UPDATE_COUNTRY
        UPDATE_DATE
        UPDATE_VERSION
        UPDATE_SUM
        ''' <summary>
        ''' This is a different thing from the UPDATE_FOLDER string constant. Enum members need the
        ''' UPDATE_INFOR_TYPE. prefix, so an unqualified UPDATE_FOLDER in this module means the
        ''' constant.
        ''' </summary>
        UPDATE_FOLDER
        UPDATE_FILENAME
        UPDATE_FILESIZE
        UPDATE_OPTION
    End Enum

    Public Enum UPDATE_COMP_REQ
        UPDATE_COMP_REQ_OFF
        UPDATE_COMP_REQ_ON
    End Enum

    Public Enum UPDATE_INFOR_FIELD
        ''' <summary>
        ''' Values run from FIELD_MODULE = 0 to FIELD_FILE = 6, and each version field is directly
        ''' followed by its checksum field.
        ''' </summary>
        FIELD_MODULE
        FIELD_DATE
        FIELD_VERSION_1
        FIELD_CHKSUM_1
        FIELD_VERSION_2
        FIELD_CHKSUM_2
        FIELD_FILE
    End Enum

    Public Enum UPDATE_INF
        ''' <summary>
        ''' UPDATE_TRUE is 0, the default of any enum field, so a fresh StrucUpdateInfor has Update
        ''' and UpdateReq set to UPDATE_TRUE until they are assigned.
        ''' </summary>
        UPDATE_TRUE
        UPDATE_FALSE
    End Enum

    ''' <summary>
    ''' UpdateInfor holds one of these for each UPDATE_ITEM. The Before and After fields pair
    ''' version and checksum strings. FileSize is an Integer, so sizes above 2,147,483,647 bytes do
    ''' not fit.
    ''' </summary>
    Public Structure StrucUpdateInfor
        Dim Update As UPDATE_INF
        Dim UpdateReq As UPDATE_INF
        Dim Language As String
        Dim BeforeVersion As String
        Dim BeforeSUM As String
        Dim AfterVersion As String
        Dim AfterSUM As String
        Dim InstPath As String
        Dim InstLanguage As String
        Dim UpdateFileName As String
        Dim CopyFileName As String
        Dim FileSize As Integer
    End Structure
    '------------------------------<グローバル構造体宣言>--------------------------------------

    '　アプリケーション設定情報構造体
    Public Structure AppSettingInformation
        ''' <summary>
        ''' Because this is a structure, assigning AppSettingInfor copies the nested ProxyCtr values
        ''' along with it rather than sharing them.
        ''' </summary>
        Dim ProxyCtr As ProxyCtrInfor           'プロキシ情報
    End Structure

    '　プロキシ設定情報構造体
    Public Structure ProxyCtrInfor
        Dim Type As PROXY_TYPE          'プロキシタイプ
        Dim Address As String           'プロキシアドレス
        ''' <summary>
        ''' The port is kept as text. Check_ProxyPort turns it into a number, or into -1 when it is
        ''' not a whole number from 0 to 65535.
        ''' </summary>
        Dim Port As String              'プロキシポート名
        Dim Name As String              'プロキシ ユーザー名
        Dim Password As String          'プロキシ パスワード        
    End Structure

    ' ダイアログ変更のためのメッセージ構造体
    Public Structure StrucMessage
        ''' <summary>
        ''' IntPtr holds a pointer-sized number in both 32-bit and 64-bit processes.
        ''' </summary>
        Dim dwData As IntPtr                    '送信する数値
        Dim MessageLength As Integer            '送信データの長さ
        Dim MessageString As String             '送信する文字列
    End Structure
    '------------------------------<グローバル変数宣言>----------------------------------------

    '　USBコマンド用変数
    Public USBCtr As Class_USBCtr = New Class_USBCtr
    ''' <summary>
    ''' Command is the outgoing buffer the CommSet_ routines write into, and Response is the
    ''' incoming buffer the Change_Binary2 functions read. Both are module-wide, so building two
    ''' commands at once would mix their bytes in the one Command.Data.
    ''' </summary>
    Public Command As Class_USBCtr.COMM_CODE
    Public Response As Class_USBCtr.COMM_CODE
    ''' <summary>
    ''' The upper bound MAX_ITEM - 1 = 2 gives three elements, indexed by ITEM_FIRMWARE,
    ''' ITEM_UTILITY and ITEM_C4000MANUAL.
    ''' </summary>
    Public UpdateInfor(UPDATE_ITEM.MAX_ITEM - 1) As StrucUpdateInfor

    Public ResString As String
    Public AppTitle As String
    ''' <summary>
    ''' The version dialog shows this after the text "Ver", so it is expected to hold only the
    ''' version number.
    ''' </summary>
    Public AppVersion As String
    Public AppPath As String
    Public AppFileName As String
    Public ImageTempPath As String                  '　テンポラリーフォルダパス
    Public UpdateTempPath As String                 '　アップデートフォルダパス

    Public Separator As String                      '　区切り文字
    Public DebugMode As Boolean = False             '　DebugMode

    Public UpdateCompletion As Boolean = False      'パソコンへのアップデートダウールした完了したらTrueになる

    Public ModelType As MODEL_CODE         'モデルタイプ

    Public DestinationCountry As DESTINATION_COUNTRY    '機種の仕向け地
    Public ftcdMonitor As FT_CD_CTR                     'MonitorFTCDスイッチの状態

    Public UpdateSaver As String            'アップデートサーバー
    Public UpdateFolder As String           'アップデートファイルフォルダ


    Public AppSettingInfor As AppSettingInformation   'アプリケーション設定情報


    '---------Single←→Byte用バイト変換モジュール
    Private Declare Sub Byte2Single Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Single, ByRef Source As Byte, ByVal Length As Short)
    ''' <summary>
    ''' Both aliases call RtlMoveMemory, which copies Length raw bytes between a Single and a Byte
    ''' passed by reference. Callers pass the first element of a byte buffer and a Length of 4, the
    ''' size of a Single.
    ''' </summary>
    Private Declare Sub Single2Byte Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByRef Source As Single, ByVal Length As Short)
    '---------Double←→Byte用バイト変換モジュール
    Private Declare Sub Byte2Double Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Double, ByRef Source As Byte, ByVal Length As Short)
    ''' <summary>
    ''' These are the same RtlMoveMemory copies for Double, used with a Length of 8.
    ''' </summary>
    Private Declare Sub Double2Byte Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByRef Source As Double, ByVal Length As Short)

    '========================================================================================
    ' 処理概要     : 各種データ運搬（文字列取得）関数
    ' 引数         :  Start     ：変換開始位置
    '                 Length    ：変換するバイト数
    ' 戻り値       :  String    ：bytes文字列
    ' 機能説明     :  ここではレスポンスされたバイト列をStringに変換してします。
    ' 備考         : 　
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Function Change_Binary2String(ByVal Start As Integer, ByVal Length As Integer) As String

        Dim Ctr As Integer

        '　変数の初期化
        Change_Binary2String = ""

        '　ー　EZUSB　データ受信　―　
        For Ctr = 0 To Length - 1
            ' Each byte becomes one character through Chr, so bytes 0–127 give their ASCII
            ' characters. A Length of 0 or less skips the loop and returns an empty string.
            ' Example: Start 4 and Length 3 read Response.Data(4) to Response.Data(6).
            Change_Binary2String = Change_Binary2String & Chr(Response.Data(Start + Ctr))
        Next

    End Function

    '========================================================================================
    ' 処理概要     : 各種データ運搬（4Byte登録）関数
    ' 引数         : 　Start    ：変換開始位置
    ' 戻り値       : 　Integer　：Integer型のデータ
    ' 機能説明     : 　
    ' 備考         : 　
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Function Change_Binary2Interger(ByVal Start As Integer) As Integer

        Dim Ctr As Integer
        Dim LongData As Integer

        '　変数の初期化
        LongData = 0

        '　---4Byteをレスポンスデータから取得---
        For Ctr = 0 To 3
            ' Shifting before each add builds the value most-significant byte first, so bytes 00
            ' 00 01 2C give ((0*256+0)*256+1)*256+44 = 300. The last shift moves the first byte
            ' into the sign bit, so FF FF FF FE gives -2. The add never overflows, because the low
            ' eight bits are zero right after each shift.
            LongData = LongData << 8
            LongData += Response.Data(Start + Ctr)
        Next

        Change_Binary2Interger = LongData

    End Function

    '========================================================================================
    ' 処理概要     : 各種データ運搬（Single登録）関数
    '                   2010/12/08　TFS)605対応(checked)
    '                           　　TFS)606対応(IntegerをLongに変更)
    ' 引数         :  Start    ：変換開始位置
    ' 戻り値       :  Single   ：変換されたSingleデータ
    ' 機能説明     :  ここではレスポンスされた4バイト文字列をSingleデータに変換します。
    ' 備考         : 　
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Function Change_Binary2Single(ByVal Start As Integer) As Single

        Dim Data As Single
        Dim Ctr As Integer
        Dim SingleBuff(4) As Byte

        '　---変数の初期化---
        Data = 0

        '　---4Byte登録---
        For Ctr = 3 To 0 Step -1
            ' The first byte received goes to index 3, which reverses the order from the wire's
            ' most-significant-first layout to the least-significant-first layout of a Single in
            ' Windows memory. Bytes 3F 80 00 00 give 1.0. Only indexes 0–3 of the five-element
            ' buffer are used, and because Start is ByVal, advancing it does not move the caller's
            ' offset.
            SingleBuff(Ctr) = Response.Data(Start)
            Start += 1
        Next Ctr

        '　---4BYte登録をSingle変数に移行---
        Byte2Single(Data, SingleBuff(0), 4)

        Change_Binary2Single = Data

    End Function

    '========================================================================================
    ' 処理概要     : 各種データ運搬（Double登録）関数
    '                   2010/12/08　TFS)605対応(checked)
    '                           　　TFS)606対応(IntegerをLongに変更)
    ' 引数         :  Start    ：変換開始位置
    ' 戻り値       :  Double   ：変換されたdoubleデータ
    ' 機能説明     :  ここではレスポンスされた8バイト文字列をDoubleデータに変換します。
    ' 備考         : 　
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Function Change_Binary2Double(ByVal Start As Integer) As Double

        Dim Data As Double
        Dim Ctr As Integer
        Dim DoubleBuff(8) As Byte

        '　---変数の初期化---
        Data = 0

        '　---8Byte登録---
        For Ctr = 7 To 0 Step -1
            ' The same reversal over eight bytes: 3F F0 00 00 00 00 00 00 gives 1.0. Only indexes
            ' 0–7 of the nine-element buffer are used.
            DoubleBuff(Ctr) = Response.Data(Start)
            Start += 1
        Next Ctr

        '　---8BYte登録をDouble変数に移行---
        Byte2Double(Data, DoubleBuff(0), 8)

        Change_Binary2Double = Data

    End Function

    '========================================================================================
    ' 処理概要     : 各種データ運搬（文字列）関数
    ' 引数         :  CommString    :送信する文字列（I->）
    ' 戻り値       :  　
    ' 機能説明     :  ここでは文字列をインデックスに変換してComm_Set（Byte登録）を行います。
    ' 備考         :
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Sub CommSet_String(ByVal CommString As String)

        Dim Ctr As Integer

        ' Writes one byte for each character at Command.Length and advances it each time, so the
        ' string lands right after any earlier fields; an empty string writes nothing. CByte
        ' throws if a character's Asc code is outside 0–255. Example: with Length at 5, "AB"
        ' writes &H41 and &H42 to Data(5) and Data(6) and leaves Length at 7.
        For Ctr = 0 To CommString.Length - 1
            Command.Data(Command.Length) = CByte(Asc(CommString.Substring(Ctr, 1)))
            Command.Length += 1
        Next

    End Sub

    '========================================================================================
    ' 処理概要     : 各種データ運搬（セパレータ追加）関数
    '                   2010/12/08　TFS)604対応
    ' 引数         : なし　
    ' 戻り値       : なし　
    ' 機能説明     : ここではセパレータの追加を行います。
    ' 備考         : 　
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Sub CommSet_Separator()

        '　---セパレータの追加---
        Command.Data(Command.Length) = &H2C
        ' &H2C is the ASCII comma written on the line above. Advancing Length keeps the next field
        ' from overwriting it.
        Command.Length += 1

    End Sub

    '========================================================================================
    ' 処理概要     : 各種データ運搬（Single登録）関数
    '                   2010/12/08　TFS)605対応(checked)
    '                               TFS)606対応(IntegerをLongに変更)
    ' 引数         :  CommValue    ：変換するSingleデータ（I->）
    ' 戻り値       :  　　
    ' 機能説明     :  ここではSingleのデータをインデックスに変換してComm_Set（Byte登録）を行います。
    ' 備考         :
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Sub CommSet_Single2Binary(ByVal CommValue As Single)

        Dim Ctr As Integer
        Dim SingleBuff(4) As Byte                    '　登録用変数

        '　---4Byte登録用バッファにデータを移行---
        Single2Byte(SingleBuff(0), CommValue, 4)

        '　---4BYte登録---
        For Ctr = 3 To 0 Step -1
            ' Single2Byte leaves the bytes least-significant first, so walking from index 3 down
            ' sends them most-significant first, the order Change_Binary2Single reads. For
            ' example, 1.0 adds 3F 80 00 00.
            Command.Data(Command.Length) = SingleBuff(Ctr)
            Command.Length += 1
        Next Ctr

    End Sub
    

    '========================================================================================
    ' 処理概要     : 各種データ運搬（Double登録）関数
    '                   2010/12/08　TFS)605対応(checked)
    '                               TFS)606対応(IntegerをLongに変更)
    ' 引数         :  CommValue    ：変換するDoubleデータ（I->）
    ' 戻り値       :  　　
    ' 機能説明     :  ここではDoubleのデータをインデックスに変換してComm_Set（Byte登録）を行います。
    ' 備考         :
    ' ===== 履 歴 ===========================================================================
    ' 番号 ｜   日  付   ｜   変  更  内  容
    '------｜------------｜------------------------------------------------------------------
    '      ｜ 2020/01/16 ｜  新規作成
    '======｜============｜==================================================================
    Public Sub CommSet_Double2Binary(ByVal CommValue As Double)

        Dim Ctr As Integer
        Dim DoubleBuff(8) As Byte                    '　登録用変数

        '　---8Byte登録用バッファにデータを移行---
        Double2Byte(DoubleBuff(0), CommValue, 8)

        '　---8BYte登録---
        For Ctr = 7 To 0 Step -1
            ' The same reversal for eight bytes, matching Change_Binary2Double: 1.0 adds 3F F0
            ' followed by six zero bytes.
            Command.Data(Command.Length) = DoubleBuff(Ctr)
            Command.Length += 1
        Next Ctr

    End Sub
    '========================================================================================
    ' 処理概要     : 文字列入力時チェック関数
    ' 引数         ：StringValue 入力チェックする文字列
    ' 戻り値       : Success = TRUE/Fail = FALSE
    ' 機能説明     :
    ' 　　　　　　 : 1～16文字で、使用可能な文字のみであるかチェックを行う
    ' *************************************************************************************NONE
    Public Function Check_StringValue(ByVal StringValue As String) As Boolean
        Dim ReturnCode As Boolean
        Dim Code As Integer
        Dim Loop_Ctr As Integer

        ReturnCode = True

        ' The length tests only set ReturnCode and do not return, so a string longer than 16
        ' characters is rejected even if every character is allowed. An empty string skips the
        ' loop and returns False.
        If StringValue.Length = 0 Then
            ReturnCode = False
        End If
        If StringValue.Length > 16 Then
            ReturnCode = False
        End If

        For Loop_Ctr = 0 To StringValue.Length - 1
            Code = Asc(StringValue.Substring(Loop_Ctr, 1))

            '0～9/A～Z/a～z/-(ハイフン)/半角スペース/.(ピリオド)を許容。

            '　　-48 = "0"
            '　　-57 = "9"
            '　　-65 = "A"
            '　　-97 = "a"
            '　　-32 = " "
            'Azのみ大文字小文字を許可する
            'ASCIIコード表の-2DH'-(ハイフン)--20H'半角スペース'-2EH'ピリオド'

            If ((Code < &H30) OrElse (Code > &H39)) Then
                ' A character fails only when it is outside the digit, upper-case and lower-case
                ' ranges and is also not a hyphen, space or period. "Model-1 A" passes, while "_"
                ' (&H5F) fails, and the loop stops at the first failing character.
                If ((Code < &H41) OrElse (Code > &H5A)) Then
                    If ((Code < &H61) OrElse (Code > &H7A)) Then
                        If Code <> &H2D AndAlso Code <> &H20 AndAlso Code <> &H2E Then
                            ReturnCode = False
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        Check_StringValue = ReturnCode

    End Function

    '========================================================================================
    ' 処理概要     : アドレス入力時チェック関数
    ' 引数         ：Address 入力チェックしたアドレス
    ' 戻り値       : Success = TRUE/Fail = FALSE
    ' 機能説明     :
    ' 　　　　　　 : 入力チェックを行う
    ' *************************************************************************************NONE
    Public Function Check_ProxyAddress(ByVal ProxyAddress As String) As Boolean
        Dim ReturnCode As Boolean
        Dim Code As Integer
        Dim Loop_Ctr As Integer

        ReturnCode = True

        If ProxyAddress.Length = 0 Then
            ReturnCode = False
        End If
        ' 253 is the longest text form a DNS name may have.
        If ProxyAddress.Length > 253 Then
            ReturnCode = False
        End If

        ' This is the same allowed set as Check_StringValue except for the space. A failing
        ' character ends the loop, but the edge tests below still run.
        For Loop_Ctr = 0 To ProxyAddress.Length - 1
            Code = Asc(ProxyAddress.Substring(Loop_Ctr, 1))

            '0～9/A～Z/a～z/-(ハイフン)/.(ピリオド)を許容。(RFC3490)

            '　　-48 = "0"
            '　　-57 = "9"
            '　　-65 = "A"
            '　　-97 = "a"
            'Azのみ大文字小文字を許可する
            'ASCIIコード表の-2DH'-(ハイフン)--2EH'.(ピリオド)

            If ((Code < &H30) OrElse (Code > &H39)) Then
                If ((Code < &H41) OrElse (Code > &H5A)) Then
                    If ((Code < &H61) OrElse (Code > &H7A)) Then
                        If Code <> &H2D AndAlso Code <> &H2E Then
                            ReturnCode = False
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        '先頭・末尾に"."または"-"がある場合エラー
        If (ProxyAddress.StartsWith(".") Or ProxyAddress.StartsWith("-") Or _
            ProxyAddress.EndsWith(".") Or ProxyAddress.EndsWith("-") Or _
            (0 < ProxyAddress.IndexOf("..")) Or (0 < ProxyAddress.IndexOf("-.")) Or _
            (0 < ProxyAddress.IndexOf(".-"))) Then

            ' IndexOf returns -1 when there is no match, and the 0 < test skips a match at index
            ' 0; such a text already starts with "." or "-" and is caught by StartsWith.
            ' "proxy..local" and "a.-b" fail, while "a--b" passes, because only doubled periods
            ' and mixed pairs are checked.
            ReturnCode = False

        End If

        Check_ProxyAddress = ReturnCode

    End Function


    '========================================================================================
    ' 処理概要     : ポート番号入力時チェック関数
    ' 引数         ：PortNo     　入力チェックしたポート番号(String)
    ' 戻り値       : 0～65535(PortNumber) 正常な場合   / -1 異常な場合
    ' 機能説明     :
    ' 　　　　　　 : 入力チェックを行う
    ' *************************************************************************************
    Public Function Check_ProxyPort(ByVal ProxyPortString As String) As Integer
        Dim ReturnCode As Integer
        Dim PortNo As Integer = 0
        ' IsNumeric accepts text such as "80.5" that Integer.TryParse rejects, and And evaluates
        ' both calls, so this branch runs only for text that parses as a whole number.
        If IsNumeric(ProxyPortString) And _
           Integer.TryParse(ProxyPortString, PortNo) Then
            ReturnCode = PortNo

            ' ポート番号チェック
            If ReturnCode < PROXY_PORTNUMBER_MIN Or _
                ReturnCode > PROXY_PORTNUMBER_MAX Then
                ' Examples: "8080" returns 8080 and "0" returns 0, while "-5" and "70000" parse
                ' but fall outside 0–65535 and return -1.
                ReturnCode = PROXY_PORT_ERR_CODE
            End If
        Else
            ' Empty text, or text that is not a whole number such as "abc" or "80.5", returns -1.
            ReturnCode = PROXY_PORT_ERR_CODE
        End If

        Check_ProxyPort = ReturnCode

    End Function


End Module
