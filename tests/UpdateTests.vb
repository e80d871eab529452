Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Res = C4000_Utility.My.Resources.MyResources

<Collection("Program")>
Public Class UpdateTests
    Implements IClassFixture(Of UpdateServerStandIn)

    Private ReadOnly Stand As DeviceStandIn
    Private ReadOnly Server As UpdateServerStandIn
    Private ReadOnly Main As frm_Main

    Public Sub New(ByVal Stand As DeviceStandIn, ByVal Server As UpdateServerStandIn)
        Me.Stand = Stand
        Me.Server = Server
        Main = Stand.Main
        ' File URLs are built from UpdateSaver, then UpdateFolder, then the item's path, as the
        ' expected names in Update2_FetchesAndParsesTheIndex show.
        UpdateSaver = Server.Url
        UpdateFolder = "SoftwareUpdate/C4000"
        AppSettingInfor.ProxyCtr = New ProxyCtrInfor With {.Type = PROXY_TYPE.PROXY_OFF, .Address = "", .Port = "", .Name = "", .Password = ""}
    End Sub

    ''' <summary>
    ''' An empty After means no newer version has been found yet; language en selects the
    ''' Manual/version/en folder.
    ''' </summary>
    Private Sub SetVersions(ByVal Item As UPDATE_ITEM, ByVal Before As String, ByVal After As String)
        UpdateInfor(Item).BeforeVersion = Before
        UpdateInfor(Item).AfterVersion = After
        UpdateInfor(Item).InstLanguage = "en"
    End Sub

    Private Function ServedSize(ByVal File As String) As Integer
        Return CInt(New FileInfo(Path.Combine(Server.Folder, "SoftwareUpdate", "C4000", File)).Length)
    End Function

    <Fact>
    Public Sub ProxySetting_EnablesOkOnlyForAValidManualProxy_AndStoresIt()
        Stand.OnUi(Function()
                       Using f As New frm_ProxySetting
                           f.Show()
                           f.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING
                           f.Text_Address.Text = "proxy-1.local"
                           ' An address alone leaves OK disabled until a port is entered.
                           Assert.False(f.Button_OK.Enabled)
                           f.Text_Port.Text = "8080"
                           Assert.True(f.Button_OK.Enabled)
                           ' Text that fails the check is refused, and the box goes back to its
                           ' last valid value.
                           f.Text_Port.Text = "80a"
                           Assert.Equal("8080", f.Text_Port.Text)
                           f.Text_Address.Text = "proxy_1"
                           Assert.Equal("proxy-1.local", f.Text_Address.Text)
                           f.Text_Address.Text = ""
                           Assert.False(f.Button_OK.Enabled)
                           ' A trailing hyphen makes the address invalid, so a valid port does not
                           ' enable OK.
                           f.Text_Address.Text = "proxy-"
                           f.Text_Port.Text = "80"
                           Assert.False(f.Button_OK.Enabled)
                           f.Text_Port.Text = "8080"
                           ' With the proxy off, OK is enabled whatever the fields hold, and the
                           ' address box is disabled.
                           f.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_OFF
                           Assert.True(f.Button_OK.Enabled)
                           Assert.False(f.Text_Address.Enabled)
                           f.Combo_ProxyType.SelectedIndex = PROXY_TYPE.PROXY_SETTING
                           f.Text_Address.Text = "proxy-1.local"
                           f.Text_UserName.Text = "user"
                           f.Text_Password.Text = "secret"
                           ' OK stores the fields in AppSettingInfor.ProxyCtr, which is checked
                           ' after the window is gone.
                           f.Button_OK.PerformClick()
                       End Using
                       Return True
                   End Function)
        With AppSettingInfor.ProxyCtr
            Assert.Equal(PROXY_TYPE.PROXY_SETTING, .Type)
            Assert.Equal({"proxy-1.local", "8080", "user", "secret"}, {.Address, .Port, .Name, .Password})
        End With
    End Sub

    <Fact>
    Public Sub ProxySetting_IsWrittenToTheRegistryWithItsPasswordEncoded_AndReadBack()
        ' Ctr_AppSettingInfor is private to frm_Main, so it is reached by reflection and run on
        ' the window's thread.
        Dim Setting As MethodInfo = GetType(frm_Main).GetMethod("Ctr_AppSettingInfor", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The person's own setting is put back afterwards.
        Stand.OnUi(Function() Setting.Invoke(Main, {FILE_CTR_FLAG.FILE_READ}))
        Dim Saved As ProxyCtrInfor = AppSettingInfor.ProxyCtr
        Try
            AppSettingInfor.ProxyCtr = New ProxyCtrInfor With {.Type = PROXY_TYPE.PROXY_SETTING, .Address = "proxy-1.local", .Port = "8080", .Name = "user", .Password = "secret"}
            Stand.OnUi(Function() Setting.Invoke(Main, {FILE_CTR_FLAG.FILE_WRITE}))

            Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(REGISTRY_64KEY_SETTING)
                Dim Stored As Byte() = CType(Key.GetValue(REGISTRY_SETTING_PASSWORD), Byte())
                ' The password is not stored as its plain UTF-8 bytes; PasswordCryptogram applied
                ' to the stored text gives it back.
                Assert.NotEqual(Text.Encoding.UTF8.GetBytes("secret"), Stored)
                Assert.Equal("secret", Main.PasswordCryptogram(Text.Encoding.UTF8.GetString(Stored)))
            End Using

            ' The setting starts empty, so the read must restore each field from the registry.
            AppSettingInfor.ProxyCtr = New ProxyCtrInfor
            Stand.OnUi(Function() Setting.Invoke(Main, {FILE_CTR_FLAG.FILE_READ}))
            With AppSettingInfor.ProxyCtr
                Assert.Equal(PROXY_TYPE.PROXY_SETTING, .Type)
                Assert.Equal({"proxy-1.local", "8080", "user", "secret"}, {.Address, .Port, .Name, .Password})
            End With
        Finally
            AppSettingInfor.ProxyCtr = Saved
            Stand.OnUi(Function() Setting.Invoke(Main, {FILE_CTR_FLAG.FILE_WRITE}))
        End Try
    End Sub

    ''' <summary>Opens step 2 and returns its message, whether Next is enabled and the titles of the message boxes it showed.</summary>
    Private Function Update2Shows() As String
        ' Result holds Label1's text and Next's state right after Show. The titles of any message
        ' boxes follow, so a result that ends in a bare | means none opened.
        Dim Result As String = ""
        Dim Shown = Stand.CloseDialogs(
            Sub()
                Using f As New frm_Update2
                    f.Show()
                    Result = f.Label1.Text & "|" & f.Button_Next.Enabled
                End Using
            End Sub,
            Function(f) f.Text)
        Return Result & "|" & String.Join("|", Shown)
    End Function

    <Fact>
    Public Sub Update2_FetchesAndParsesTheIndex()
        ' The installed versions are older than the served ones (01-10-06, 1.10 and 1.01.00), and
        ' the Afters are cleared so that only the fetch can fill them.
        SetVersions(UPDATE_ITEM.ITEM_FIRMWARE, "01-10-05", "")
        SetVersions(UPDATE_ITEM.ITEM_UTILITY, "1.00.00", "")
        SetVersions(UPDATE_ITEM.ITEM_C4000MANUAL, "1.00", "")
        Assert.Equal(Res.ReString_UpdateMsg3 & "|True|", Update2Shows())
        With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
            Assert.Equal("01-10-06", .AfterVersion)
            ' The URL is made of Url, folder, Firmware, version and file name, the same path whose
            ' size ServedSize reads.
            Assert.Equal(Server.Url & "/SoftwareUpdate/C4000/Firmware/01-10-06/C4000_FW_011006.txt", .UpdateFileName)
            Assert.Equal(ServedSize("Firmware/01-10-06/C4000_FW_011006.txt"), .FileSize)
        End With
        With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
            Assert.Equal("1.10", .AfterVersion)
            Assert.Equal(Server.Url & "/SoftwareUpdate/C4000/Manual/1.10/en/C4000ManualSetup.msi", .UpdateFileName)
            Assert.Equal(ServedSize("Manual/1.10/en/C4000ManualSetup.msi"), .FileSize)
        End With
        Assert.Equal("1.01.00", UpdateInfor(UPDATE_ITEM.ITEM_UTILITY).AfterVersion)
    End Sub

    <Fact>
    Public Sub Update2_ReportsAnInvalidProxyAMissingIndexAndSkipsOtherLanguages()
        ' An invalid proxy address gives Msg13 with Next disabled and no message box.
        AppSettingInfor.ProxyCtr = New ProxyCtrInfor With {.Type = PROXY_TYPE.PROXY_SETTING, .Address = "proxy-", .Port = "8080", .Name = "", .Password = ""}
        Assert.Equal(Res.ReString_UpdateMsg13 & "|False|", Update2Shows())

        AppSettingInfor.ProxyCtr.Type = PROXY_TYPE.PROXY_OFF
        ' A folder the server does not have gives the same message plus one box titled Software
        ' update (2/4).
        UpdateFolder = "SoftwareUpdate/Missing"
        Dim Shown As String = Update2Shows()
        Assert.StartsWith(Res.ReString_UpdateMsg13 & "|False|", Shown)
        Assert.EndsWith("|Software update (2/4)", Shown)

        UpdateFolder = "SoftwareUpdate/C4000"
        SetVersions(UPDATE_ITEM.ITEM_C4000MANUAL, "1.00", "")
        ' No ja manual is expected in the index, so the manual keeps an empty After while the rest
        ' still succeeds with Msg3.
        UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL).InstLanguage = "ja"
        Assert.Equal(Res.ReString_UpdateMsg3 & "|True|", Update2Shows())
        Assert.Equal("", UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL).AfterVersion)
    End Sub

    <Fact>
    Public Sub Update3_OffersExactlyTheNewerItems()
        ' The firmware is newer on the server, the manual equal and the utility older, so only the
        ' firmware is offered and checked, and the other boxes stay disabled.
        SetVersions(UPDATE_ITEM.ITEM_FIRMWARE, "01-10-05", "01-10-06")
        SetVersions(UPDATE_ITEM.ITEM_C4000MANUAL, "1.10", "1.10")
        SetVersions(UPDATE_ITEM.ITEM_UTILITY, "1.00.00", "0.90.00")
        Stand.OnUi(Function()
                       Using f As New frm_Update3
                           f.Show()
                           Assert.Equal({True, False, False}, {f.Check_FW.Checked, f.Check_Manual.Enabled, f.Check_Utility.Enabled})
                           Assert.Equal(Res.ReString_UpdateMsg1, f.Label_Message.Text)
                           Assert.True(f.Button_Next.Enabled)
                           ' Unchecking the only offered item disables Next and clears its
                           ' UpdateReq.
                           f.Check_FW.Checked = False
                           Assert.False(f.Button_Next.Enabled)
                           Assert.Equal(UPDATE_INF.UPDATE_FALSE, UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE).UpdateReq)
                       End Using
                       ' With nothing newer for any item, the step shows Msg2 and no new firmware
                       ' version, shows OK instead of Cancel, and leaves Next disabled.
                       SetVersions(UPDATE_ITEM.ITEM_FIRMWARE, "01-10-06", "")
                       Using f As New frm_Update3
                           f.Show()
                           Assert.Equal("", f.Label_FWNeoVer.Text)
                           Assert.Equal(Res.ReString_UpdateMsg2, f.Label_Message.Text)
                           Assert.Equal("OK", f.Button_Cancel.Text)
                           Assert.False(f.Button_Next.Enabled)
                       End Using
                       Return True
                   End Function)
    End Sub

    <Fact>
    Public Sub Update_WritesTheFirmwareToTheDevice()
        Stand.ClearLog()
        ' Clicks through the whole wizard from the Update button and records one value per step.
        ' frm_Update2 is handled only once its Next is enabled, and frm_Update4 only once its OK
        ' is, so windows still working are left open.
        Dim Shown = Stand.CloseDialogs(
            Sub() Main.Button_Update.PerformClick(),
            Function(f)
                Select Case True
                    Case TypeOf f Is frm_Update1
                        DirectCast(f, frm_Update1).Button_Next.PerformClick()
                        Return DirectCast(f, frm_Update1).Label_VerFW.Text
                    Case TypeOf f Is frm_Update2 AndAlso DirectCast(f, frm_Update2).Button_Next.Enabled
                        DirectCast(f, frm_Update2).Button_Next.PerformClick()
                        Return f.Text
                    Case TypeOf f Is frm_Update3
                        With DirectCast(f, frm_Update3)
                            ' Only the firmware is written.
                            .Check_Manual.Checked = False
                            .Check_Utility.Checked = False
                            .Button_Next.PerformClick()
                            Return .Label_FWNeoVer.Text
                        End With
                    Case TypeOf f Is frm_Update4 AndAlso DirectCast(f, frm_Update4).Button_OK.Enabled
                        DirectCast(f, frm_Update4).Button_OK.PerformClick()
                        Return DirectCast(f, frm_Update4).Label_UpdateMsg.Text
                End Select
                Return Nothing
            End Function)
        ' The new firmware version is shown with its first field as **.
        Assert.Equal({"01-10-05", "Software update (2/4)", "**-10-06", Res.ReString_UpdateComp}, Shown)

        ' Each non-empty record not starting with B is expected as a command: D, plus its second
        ' character, a space and the rest, so UA00010000 becomes DA 00010000.
        Dim Records = File.ReadAllLines(Path.Combine(Server.Folder, "SoftwareUpdate", "C4000", "Firmware", "01-10-06", "C4000_FW_011006.txt")) _
                      .Where(Function(l) l <> "" AndAlso Not l.StartsWith("B")).Select(Function(l) "D" & l.Substring(1, 1) & " " & l.Substring(2))
        ' ST, RT0 and DR are dropped, since monitor checks and busy polls add them in varying
        ' numbers; the remaining commands must match in order.
        Dim Sent = Stand.Log().Where(Function(l) l <> "ST" AndAlso l <> "RT0" AndAlso l <> "DR").ToArray()
        Assert.Equal({"RT1", "MN", "FV", "DV", "DEN"}.Concat(Records).Concat({"DD", "DN", "unplugged"}), Sent.Take(Sent.Length - 1))
        Assert.StartsWith("plugged", Sent.Last())
        Assert.Equal("RT0", Stand.Log().Last())

        ' A line that does not convert stops the write as a failure: no DD, no restart.
        Stand.Monitor(False)
        ' UPZZ does not convert; FileSize 18 covers the two lines with CR LF, 12 plus 6 bytes.
        File.WriteAllText(Path.Combine(Server.Folder, "Malformed.txt"), "UA00010000" & vbCrLf & "UPZZ" & vbCrLf)
        With UpdateInfor(UPDATE_ITEM.ITEM_FIRMWARE)
            .UpdateFileName = Server.Url & "/Malformed.txt"
            .FileSize = 18
        End With
        Stand.ClearLog()
        Dim Message As String = ""
        Dim Errors = Stand.CloseDialogs(Sub()
                                            Using f As New frm_Update4
                                                f.Show()
                                                Message = f.Label_UpdateMsg.Text
                                            End Using
                                        End Sub, Function(f) f.Text)
        Stand.Control("normal")
        Stand.Monitor(True)
        Assert.Equal(Res.ReString_UpdateMsg19, Message)
        Assert.Single(Errors)
        ' Only the first record reaches the device: there is no DP for the bad line, and no DD or
        ' DN.
        Assert.Equal({"DV", "DEN", "DA 00010000"}, Stand.Log().Where(Function(l) l.StartsWith("D") AndAlso l <> "DR"))
    End Sub

    <Fact>
    Public Sub Update4_RunsTheManualsInstaller_AndReportsAFailedDownload()
        Dim InstallerLog As String = Path.Combine(Path.GetTempPath(), "c4000-installer.log")
        File.Delete(InstallerLog)
        ' Only the manual is requested, so no firmware is written to the device.
        For Each Item As UPDATE_ITEM In {UPDATE_ITEM.ITEM_FIRMWARE, UPDATE_ITEM.ITEM_UTILITY, UPDATE_ITEM.ITEM_C4000MANUAL}
            UpdateInfor(Item).UpdateReq = UPDATE_INF.UPDATE_FALSE
        Next
        With UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL)
            .UpdateReq = UPDATE_INF.UPDATE_TRUE
            .UpdateFileName = Server.Url & "/SoftwareUpdate/C4000/Manual/1.10/en/C4000ManualSetup.msi"
            .CopyFileName = UpdateTempPath & "\C4000ManualSetup.msi"
            .FileSize = ServedSize("Manual/1.10/en/C4000ManualSetup.msi")
        End With
        Dim ShowUpdate4 = Function() Stand.OnUi(Function()
                                                     Using f As New frm_Update4
                                                         f.Show()
                                                         Return f.Label_UpdateMsg.Text
                                                     End Using
                                                 End Function)
        Assert.Equal(Res.ReString_UpdateComp, ShowUpdate4())
        Assert.Equal({"C4000ManualSetup.msi ran"}, File.ReadAllLines(InstallerLog))

        ' A file the server lacks ends the step with Msg19, the same message as the failed
        ' firmware write.
        UpdateInfor(UPDATE_ITEM.ITEM_C4000MANUAL).UpdateFileName = Server.Url & "/SoftwareUpdate/C4000/Manual/1.10/en/Missing.msi"
        Assert.Equal(Res.ReString_UpdateMsg19, ShowUpdate4())
    End Sub

End Class
