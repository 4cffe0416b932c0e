' Stand-in for the client's shared library AocCommon: the startup options of the client, kept as
' the user's autostart entry (HKCU ...\CurrentVersion\Run) and the client's minimized setting.
Namespace AocCommon
    Public Class Application
        Public Const RUN_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"
        Public Const RUN_VALUE As String = "aocphone"
        Public Const SETTINGS_KEY As String = "Software\Lormevan\4902\AOCPhone\Settings"
        Public Const MINIMIZED_VALUE As String = "LaunchMinimized"

        Public Sub SetStartupOptions(ByVal launchAtStartup As Boolean, ByVal minimized As Boolean)
            Using run As RegistryKey = Registry.CurrentUser.CreateSubKey(RUN_KEY)
                If launchAtStartup Then
                    run.SetValue(RUN_VALUE, """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "aocphone.exe") & """")
                Else
                    run.DeleteValue(RUN_VALUE, False)
                End If
            End Using
            Using settings As RegistryKey = Registry.CurrentUser.CreateSubKey(SETTINGS_KEY)
                settings.SetValue(MINIMIZED_VALUE, If(minimized, "1", "0"))
            End Using
        End Sub
    End Class
End Namespace
