' Stand-in for the System.Management (WMI) members that C4000Comm calls, for machines where the
' framework's WMI does not run (Mono). The Win32_SerialPort query lists the serial ports that a
' device stand-in announces while it runs: one file per device in the announcement folder, named
' by the announcing process's id and holding the port's path (DeviceID) on its first line and its
' USB PnP device ID on its second. Any other query lists nothing.
Imports System.Collections
Imports System.IO

Namespace System.Management

    Public Class ObjectQuery
        Public Property QueryString As String = ""
    End Class

    Public Class ManagementObject
        Private ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal DeviceID As String, ByVal PnpDeviceID As String)
            Properties("DeviceID") = DeviceID
            Properties("PnpDeviceID") = PnpDeviceID
        End Sub

        Default Public ReadOnly Property Item(ByVal PropertyName As String) As Object
            Get
                Return Properties(PropertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly Objects As List(Of ManagementObject)

        Friend Sub New(ByVal Objects As List(Of ManagementObject))
            Me.Objects = Objects
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Objects.GetEnumerator()
        End Function

        ''' <summary>The listed objects hold nothing to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Inherits ComponentModel.Component
        ''' <summary>The folder in which device stand-ins announce their ports.</summary>
        Private Shared ReadOnly AnnounceFolder As String = Path.Combine(Path.GetTempPath(), "c4000-usb")

        Public Property Query As New ObjectQuery

        Public Function [Get]() As ManagementObjectCollection
            Dim Found As New List(Of ManagementObject)
            If Query.QueryString.ToUpperInvariant().Contains("WIN32_SERIALPORT") AndAlso Directory.Exists(AnnounceFolder) Then
                For Each Announce As String In Directory.GetFiles(AnnounceFolder)
                    ' An announcement whose process has ended is a device that is gone.
                    If Directory.Exists("/proc/" & Path.GetFileName(Announce)) Then
                        Dim Lines As String() = File.ReadAllLines(Announce)
                        If Lines.Length >= 2 Then Found.Add(New ManagementObject(Lines(0), Lines(1)))
                    End If
                Next
            End If
            Return New ManagementObjectCollection(Found)
        End Function
    End Class

End Namespace
