Imports System.Reflection

<Collection("Program")>
Public Class DeviceTests

    Private ReadOnly Stand As DeviceStandIn
    Private ReadOnly Main As frm_Main

    ''' <summary>
    ''' Earlier tests can leave boot mode on, other status bits set or the monitor stopped.
    ''' </summary>
    Public Sub New(ByVal Stand As DeviceStandIn)
        Me.Stand = Stand
        Main = Stand.Main
        Stand.Control("normal")
        Stand.Control("status 40")
        Stand.Monitor(True)
        Assert.True(ShowsState("C-4000 connected"), "not connected to the stand-in")
    End Sub

    ''' <summary>
    ''' Polls every 20 ms for up to 3 s, as the monitor updates the text only on its timer.
    ''' </summary>
    Private Function ShowsState(ByVal Text As String) As Boolean
        Return DeviceStandIn.WaitFor(Function() Stand.OnUi(Function() Main.Status_USB.Text) = Text, 3000)
    End Function

    Private Function Enabled(ByVal Button As Button) As Boolean
        Return Stand.OnUi(Function() Button.Enabled)
    End Function

    <Fact>
    Public Sub ConnectionMonitor_FollowsTheDevice()
        ' Status bits: 40 is idle plus 01 busy; 50 adds the error bit 10, which still allows an
        ' update; 48 adds only the warning bit 08, which shows as plainly connected.
        Stand.Control("status 41")
        Assert.True(ShowsState("C-4000 connected (busy)"))
        Assert.False(Enabled(Main.Button_Infor))
        Assert.False(Enabled(Main.Button_Update))

        Stand.Control("status 50")
        Assert.True(ShowsState("C-4000 connected (error)"))
        Assert.False(Enabled(Main.Button_Infor))
        Assert.True(Enabled(Main.Button_Update))

        Stand.Control("status 48")
        Assert.True(ShowsState("C-4000 connected"))
        Assert.True(Enabled(Main.Button_Infor))

        Stand.Control("status 40")
        Stand.Control("boot")
        Assert.True(ShowsState("C-4000 connected (error)"))
        Assert.False(Enabled(Main.Button_Infor))
        Stand.Control("normal")
        Assert.True(ShowsState("C-4000 connected"))

        Stand.Control("unplug")
        Assert.True(ShowsState("C-4000 not connected"))
        Assert.False(Enabled(Main.Button_Update))
        Stand.Control("plug")
        Assert.True(ShowsState("C-4000 connected"))

        ' Remote: shown busy, and RT0 takes the controller out of remote mode.
        Stand.Monitor(False)
        Stand.Control("status 42")
        ' Status 42 holds the remote bit 02, so the first check sends ST, reports busy and sends
        ' RT0, which clears that bit; the second check then sees idle.
        Stand.ClearLog()
        Assert.Equal(frm_Main.USBCONNECT_TYPE.USB_CONNECT_BUSY, Stand.OnUi(Function() Main.USB_ConnectCheck(True)))
        Assert.Equal({"ST", "RT0"}, Stand.Log())
        Assert.Equal(frm_Main.USBCONNECT_TYPE.USB_CONNECT_IDLE, Stand.OnUi(Function() Main.USB_ConnectCheck(True)))
    End Sub

    <Fact>
    Public Sub Information_ShowsTheDevicesValues()
        ' The defaults are SAr 4 and FTr 1; SAr 1 maps to the second destination, MC-U200 EU, and
        ' FTr 0 maps to Disabled.
        Stand.Control("reply SAr 1")
        Stand.Control("reply FTr 0")
        Stand.ClearLog()
        Dim Shown As List(Of String)
        Try
            Shown = Stand.CloseDialogs(
                Sub() Main.Button_Infor.PerformClick(),
                Function(f)
                    Dim Info = DirectCast(f, frm_ModelInformation)
                    Return Info.Label_ModelValue.Text & "|" & Info.Label_DestinationValue.Text & "|" & Info.Label_FTCDValue.Text
                End Function)
        Finally
            Stand.Control("reply SAr 4")
            Stand.Control("reply FTr 1")
        End Try
        Assert.Equal({"C-4000|MC-U200 EU|Disabled"}, Shown)
        Dim Sent = Stand.Log().SkipWhile(Function(l) l <> "RT1").Take(5)
        Assert.Equal({"RT1", "MN", "SAr", "FTr", "RT0"}, Sent)
    End Sub

    <Fact>
    Public Sub Nak_ShowsTheErrorDialogWithCommandAndCode()
        ' The NAK waits for MN, so the RT1 before it is answered normally; of the two windows
        ' inspected, the first is the error dialog.
        Stand.Control("nak 05 MN")
        Dim Shown = Stand.CloseDialogs(
            Sub() Main.Button_Infor.PerformClick(),
            Function(f) f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
        Assert.Equal(2, Shown.Count)
        Assert.Equal("Communication error|" & C4000_Utility.My.Resources.MyResources.ReString_Comm_ACKNAK & vbCrLf &
                     "Command=MN" & vbCrLf & "Command Error Information=5", Shown(0))
    End Sub

    <Fact>
    Public Sub FailedAcknowledgements_AreReportedAsNak()
        Stand.Monitor(False)
        Dim ACKNAK As Long = &H80000000
        ' A result of 0 means success; &H80000000 marks a negative or missing acknowledgement, and
        ' NAKType keeps the NAK's code or 0.
        Dim SendST = Function() Stand.OnUi(Function() USBCtr.CommandCtr_String("ST", Response, Class_USBCtr.ERROR_TYPE.ERR_NONE_CHECK))

        ' With no command named, the NAK hits the next command, which is ST.
        Stand.Control("nak 1f")
        Assert.Equal(ACKNAK, SendST())
        Assert.Equal(CByte(&H1F), USBCtr.NAKType)

        Stand.Control("short")
        Assert.Equal(ACKNAK, SendST())
        Assert.Equal(CByte(0), USBCtr.NAKType)

        Stand.Control("silent")
        Assert.Equal(ACKNAK, SendST())
        Assert.Equal(CByte(0), USBCtr.NAKType)

        ' The next command is answered in full again.
        Assert.Equal(0L, Stand.OnUi(Function() USBCtr.CommandCtr_String("MN", Response, Class_USBCtr.ERROR_TYPE.ERR_NONE_CHECK)))
        Assert.Equal("C-4000", USBCtr.Binary2String(Response))
    End Sub

End Class
