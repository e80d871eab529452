' Stand-in for a C-4000 controller on USB. It opens a pseudo-terminal, announces it to the WMI
' stand-in (stubs/Management) as USB\VID_0A41&PID_7005&MI_02\... while it is plugged in, and answers
' each command the program sends on it: 06h 00h (ACK) first, then a reply of a 5-byte header
' (byte 2: the STATUS_1 bits) and its data, in one write. It logs each command it receives on
' standard output and takes control lines on standard input:
'   status XX   set the status bits (hexadecimal, e.g. 40 idle, 01 busy, 08 warning, 10 error)
'   boot        enter boot mode          normal    leave boot mode
'   nak XX [C]  answer the next command (the next C, if given) with a NAK whose code is XX
'   reply C D.. answer the command C with the data D.. from then on (e.g. reply SAr 2, reply FV 01 BOOT 10 USER 06 FONT)
'   short       answer the next command with a 1-byte acknowledgement
'   silent      do not answer the next command
'   unplug      disconnect               plug      connect again
' It exits when standard input ends.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Module Device

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100
    Private Const POLLIN As Short = 1

    <StructLayout(LayoutKind.Sequential)>
    Private Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure

    <DllImport("libc")> Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc", EntryPoint:="open")> Private Function open_(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="close")> Private Function close_(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc", EntryPoint:="read")> Private Function read_(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", EntryPoint:="write")> Private Function write_(ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function poll(ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
    End Function

    Private ReadOnly Gate As New Object
    Private Master As Integer = -1
    Private Slave As Integer = -1
    Private Status As Byte = &H40
    Private BootMode As Boolean = False
    Private NextAnswer As String = ""           ' "nak", "short" or "silent" for the next command
    Private NakCode As Byte
    Private NakFor As String = ""                ' the command that the NAK waits for, or "" for any
    Private DownloadBusyPolls As Integer = 0     ' DR polls that still answer busy
    Private ReadOnly Replies As New Dictionary(Of String, String) From {{"MN", "C-4000"}, {"SAr", "4"}, {"FTr", "1"}, {"FV", "01 BOOT 10 USER 05 FONT"}}
    Private ReadOnly AnnounceFile As String = Path.Combine(Path.GetTempPath(), "c4000-usb", Process.GetCurrentProcess().Id.ToString())

    Sub Main()
        Plug()
        Dim Worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        Worker.Start()
        Dim Line As String = Console.ReadLine()
        While Line IsNot Nothing
            Control(Line.Trim())
            Line = Console.ReadLine()
        End While
        SyncLock Gate
            Unplug()
        End SyncLock
    End Sub

    Private Sub Control(ByVal Line As String)
        Dim Word As String() = Line.Split(" "c)
        SyncLock Gate
            Select Case Word(0)
                Case "status" : Status = Convert.ToByte(Word(1), 16)
                Case "boot" : BootMode = True
                Case "normal" : BootMode = False
                Case "nak" : NextAnswer = "nak" : NakCode = Convert.ToByte(Word(1), 16) : NakFor = If(Word.Length > 2, Word(2), "")
                Case "short", "silent" : NextAnswer = Word(0)
                Case "reply" : Replies(Word(1)) = String.Join(" ", Word.Skip(2))
                Case "unplug" : Unplug()
                Case "plug" : If Master < 0 Then Plug()
                Case "" : Return
                Case Else : Log("? " & Line) : Return
            End Select
        End SyncLock
        Log("control " & Line)
    End Sub

    Private Sub Log(ByVal Text As String)
        Console.Out.WriteLine(Text)
        Console.Out.Flush()
    End Sub

    ' Opens a new pseudo-terminal and announces it. The slave side stays open here too, since the
    ' master side fails with EIO while nothing holds it and the program reopens the port often.
    Private Sub Plug()
        Master = posix_openpt(O_RDWR Or O_NOCTTY)
        grantpt(Master)
        unlockpt(Master)
        Dim PortPath As String = Marshal.PtrToStringAnsi(ptsname(Master))
        Slave = open_(PortPath, O_RDWR Or O_NOCTTY)
        Directory.CreateDirectory(Path.GetDirectoryName(AnnounceFile))
        File.WriteAllText(AnnounceFile & ".new", PortPath & vbLf & "USB\VID_0A41&PID_7005&MI_02\6&2C4A1F0&0&0002" & vbLf)
        File.Copy(AnnounceFile & ".new", AnnounceFile, True)
        File.Delete(AnnounceFile & ".new")
        Log("plugged " & PortPath)
    End Sub

    Private Sub Unplug()
        If Master < 0 Then Return
        File.Delete(AnnounceFile)
        close_(Slave)
        close_(Master)
        Master = -1
        Slave = -1
        Log("unplugged")
    End Sub

    ' Reads one command: what arrives until the line has been quiet for 10 ms.
    Private Function ReadCommand(ByVal Fd As Integer) As Byte()
        Dim Received As New List(Of Byte)
        Dim Buffer(4095) As Byte
        Dim Wait As Integer = 100
        Do
            Dim Poller As New PollFd With {.fd = Fd, .events = POLLIN}
            If poll(Poller, 1, Wait) <= 0 OrElse (Poller.revents And POLLIN) = 0 Then Exit Do
            Dim Count As Integer = read_(Fd, Buffer, New IntPtr(Buffer.Length)).ToInt32()
            If Count <= 0 Then Exit Do
            Received.AddRange(Buffer.Take(Count))
            Wait = 10
        Loop
        Return Received.ToArray()
    End Function

    Private Sub Serve()
        Do
            Dim Fd As Integer
            SyncLock Gate
                Fd = Master
            End SyncLock
            If Fd < 0 Then
                Thread.Sleep(50)
                Continue Do
            End If
            Dim Received As Byte() = ReadCommand(Fd)
            If Received.Length = 0 Then Continue Do
            SyncLock Gate
                If Fd = Master Then Answer(Received)
            End SyncLock
        Loop
    End Sub

    Private Sub Answer(ByVal Received As Byte())
        Dim Name As String = Encoding.ASCII.GetString(Received, 0, Math.Min(2, Received.Length))
        Dim Command As String
        If Name = "DA" OrElse Name = "DP" Then
            Command = Name & " " & BitConverter.ToString(Received, 2).Replace("-", "")
        Else
            Command = Encoding.ASCII.GetString(Received)
        End If
        Log(Command)

        Dim Reply As New List(Of Byte)
        If NextAnswer <> "" AndAlso (NakFor = "" OrElse NakFor = Command) Then
            Select Case NextAnswer
                Case "nak" : Reply.AddRange({&H15, NakCode})
                Case "short" : Reply.Add(&H6)
            End Select
            NextAnswer = ""
            NakFor = ""
            Send(Reply.ToArray())
            Return
        End If

        Dim Data As String = ""
        Dim Restart As Boolean = False
        Select Case Command
            Case "RT1" : Status = Status Or CByte(&H2) : Data = "1"
            Case "RT0"
                Status = Status And Not CByte(&H2)
                If Not BootMode Then Data = "0"
            Case "DV" : BootMode = True
            Case "DEN", "DD" : DownloadBusyPolls = 2 : Data = Chr(&H41)
            Case "DR"
                DownloadBusyPolls -= 1
                Data = If(DownloadBusyPolls > 0, Chr(&H41), Chr(&H40))
            Case "DN" : Restart = True
            Case Else
                If Name = "DA" OrElse Name = "DP" Then Data = Chr(&H40)
        End Select
        If Replies.ContainsKey(Command) Then Data = Replies(Command)

        Reply.AddRange({&H6, &H0})
        Reply.AddRange({&H2, CByte(Data.Length), Status, &H0, &H0})
        Reply.AddRange(Encoding.ASCII.GetBytes(Data))
        Send(Reply.ToArray())

        If Restart Then
            ' DN: the controller restarts in normal mode, gone from USB for a moment.
            Thread.Sleep(300)
            Unplug()
            BootMode = False
            Thread.Sleep(1500)
            Plug()
        End If
    End Sub

    Private Sub Send(ByVal Reply As Byte())
        write_(Master, Reply, New IntPtr(Reply.Length))
    End Sub

End Module
