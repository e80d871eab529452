' Stand-in for the manual's and the utility's installers. Run as an installer (no arguments), it
' records that it ran, under the name it was started as, in c4000-installer.log in the temporary
' folder, and exits. Run as "/register KEY VERSION LANGUAGE PATH", it stands in for the
' installers' registration: it writes Version, Path and Language under
' HKLM\SOFTWARE\WOW6432Node\TORVONEX CORPORATION\C-4000\KEY, where the program reads them.
Imports System.IO
Imports Microsoft.Win32

Module Installer

    Sub Main(ByVal Args As String())
        If Args.Length = 5 AndAlso Args(0) = "/register" Then
            Using Key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\WOW6432Node\TORVONEX CORPORATION\C-4000\" & Args(1))
                Key.SetValue("Version", Args(2))
                Key.SetValue("Language", Args(3))
                Key.SetValue("Path", Args(4))
            End Using
        Else
            File.AppendAllText(Path.Combine(Path.GetTempPath(), "c4000-installer.log"),
                               Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location) & " ran" & vbLf)
        End If
    End Sub

End Module
