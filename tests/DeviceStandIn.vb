Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The tests that run the program's main window against the device stand-in.</summary>
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of DeviceStandIn)
End Class

''' <summary>
''' Runs the device stand-in (stubs/Device) and the program's main window against it, as the
''' program joins them: frm_Main run by Application.Run on its own thread, its Load and connection
''' monitor running there. Tests reach the window through OnUi.
''' </summary>
Public Class DeviceStandIn
    Implements IDisposable

    Private ReadOnly Device As Process
    Private ReadOnly Lines As New List(Of String)
    Public Main As frm_Main

    Public Sub New()
        Device = New Process()
        Device.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "C4000Device.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        AddHandler Device.OutputDataReceived, Sub(s, e)
                                                  If e.Data IsNot Nothing Then SyncLock Lines : Lines.Add(e.Data) : End SyncLock
                                              End Sub
        Device.Start()
        Device.BeginOutputReadLine()
        WaitFor(Function() Log().Any(Function(l) l.StartsWith("plugged")), 10000)
        Dim Shown As New ManualResetEvent(False)
        Dim Ui As New Thread(Sub()
                                 Main = C4000_Utility.My.MyProject.Forms.frm_Main
                                 AddHandler Main.Shown, Sub() Shown.Set()
                                 Application.Run(Main)
                             End Sub) With {.IsBackground = True}
        Ui.SetApartmentState(ApartmentState.STA)
        Ui.Start()
        Assert.True(Shown.WaitOne(20000), "main window did not open")
    End Sub

    ''' <summary>Runs Work on the window's thread and returns its result.</summary>
    Public Function OnUi(Of T)(ByVal Work As Func(Of T)) As T
        Dim Running As IAsyncResult = Main.BeginInvoke(Work)
        Assert.True(Running.AsyncWaitHandle.WaitOne(120000), "the window's thread did not answer")
        Return DirectCast(Main.EndInvoke(Running), T)
    End Function

    ''' <summary>Starts or stops the window's connection monitor.</summary>
    Public Sub Monitor(ByVal Running As Boolean)
        OnUi(Function()
                 Main.IntervalTimer.Enabled = Running
                 Return Running
             End Function)
    End Sub

    ''' <summary>The commands and events the stand-in has logged so far.</summary>
    Public Function Log() As String()
        SyncLock Lines
            Return Lines.ToArray()
        End SyncLock
    End Function

    Public Sub ClearLog()
        SyncLock Lines
            Lines.Clear()
        End SyncLock
    End Sub

    ''' <summary>Sends a control line to the stand-in and waits until it has taken it.</summary>
    Public Sub Control(ByVal Line As String)
        Device.StandardInput.WriteLine(Line)
        Device.StandardInput.Flush()
        Assert.True(WaitFor(Function() Log().Contains("control " & Line), 5000), "stand-in did not take " & Line)
    End Sub

    ''' <summary>Waits until Condition holds or Milliseconds pass.</summary>
    Public Shared Function WaitFor(ByVal Condition As Func(Of Boolean), ByVal Milliseconds As Integer) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        While Not Condition()
            If Watch.ElapsedMilliseconds > Milliseconds Then Return False
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Runs Action on the window's thread and hands each modal window that opens meanwhile to
    ''' Inspect, every 200 ms until Inspect returns something: that is recorded, and the window is
    ''' closed unless Inspect closed it. Returns what was recorded.
    ''' </summary>
    Public Function CloseDialogs(ByVal Action As Action, ByVal Inspect As Func(Of Form, String)) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Running As IAsyncResult = Main.BeginInvoke(Action)
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        Do
            Assert.True(Watch.ElapsedMilliseconds < 120000, "the dialogs did not end")
            Thread.Sleep(200)
            OnUi(Function()
                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                         Dim Result As String = If(f.Modal, Inspect(f), Nothing)
                         If Result IsNot Nothing Then
                             Seen.Add(Result)
                             If f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.OK
                         End If
                     Next
                     Return True
                 End Function)
        Loop Until Running.IsCompleted
        Main.EndInvoke(Running)
        Return Seen
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Monitor(False)
        Finally
            Device.StandardInput.Close()
            If Not Device.WaitForExit(5000) Then Device.Kill()
        End Try
    End Sub
End Class
