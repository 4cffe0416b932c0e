''' <summary>The first run with confdirect.ini beside the program, read by Main itself.</summary>
<Collection("wizard")>
Public Class FirstRunTests
    ''' <summary>
    ''' The ini sits beside the program, where Main reads it. Each test deletes it in a Finally
    ''' block, so a failing assertion leaves no file for the next test.
    ''' </summary>
    Private ReadOnly mIniFile As String = IO.Path.Combine(AppPath(), "confdirect.ini")

    ''' <summary>
    ''' xUnit builds a new instance for every test. Clearing the registry and the ini files here
    ''' means every test starts without keys from an earlier test in the "wizard" collection.
    ''' </summary>
    Public Sub New()
        ClearRegistry()
    End Sub

    ''' <summary>
    ''' WriteAllLines replaces any earlier file. The section headers and key=value lines are written
    ''' in the order given.
    ''' </summary>
    Private Sub WriteIni(ByVal ParamArray lines() As String)
        IO.File.WriteAllLines(mIniFile, lines)
    End Sub

    ''' <summary>
    ''' Reads under the user's product root through ReadValue. It returns Nothing when the key or
    ''' the value is missing, which is what Assert.Null relies on.
    ''' </summary>
    Private Shared Function Setting(ByVal key As String, ByVal name As String) As Object
        Return ReadValue(Registry.CurrentUser, "Software\Lormevan\" & key, name)
    End Function

    <Fact>
    Public Sub AFullFileIsImportedAndWithoutCentralServicesSavedSilently()
        ' This is a complete file: every LDAP entry including port, the address section, and the
        ' profile given by name as "basic".
        WriteIni("[LDAP]", "host=ldap.example", "base=o=example", "port=389", "login=reader", "password=secret", "show_path=\tools", "show_application=show.exe",
                 "[ADDRESS]", "Hostname=localhost",
                 "[PIMPHONY]", "Edn=1001", "Profil=basic")
        Try
            ' CSPort gets a port that FreePort found free, but no StandIn is started on it, so
            ' nothing answers there.
            Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSPort", CStr(StandIn.FreePort()))
            ' False means the message loop never ran. If the wizard ever went idle with a window
            ' open, the check would fail the test.
            Assert.False(RunMain(Sub() Assert.Fail("the silent run shows no window")))
        Finally
            IO.File.Delete(mIniFile)
        End Try
        ' Expected values line up with the registry names one by one, so login=reader lands in
        ' "user" and password=secret lands in "passwd". The file has no line for advDialbyName,
        ' yet "11" is written here, while the next test finds it absent.
        Assert.Equal({"ldap.example", "o=example", "389", "reader", "secret", "\tools", "show.exe", "11"},
                     {"server", "base", "port", "user", "passwd", "ShowCommandPath", "ShowCommandApplication", "advDialbyName"}.Select(Function(n) Setting("4902\popup\ldap", n)).ToArray())
        Assert.Equal("localhost", Setting("TSpi_CSTA", "SwitchName"))
        Assert.Equal("1001", Setting("4902\AOCPhone\Settings", "CSLogin"))
        Assert.Equal("0", Setting("4902\AOCPhone\Settings", "CSUse"))
        ' The name "basic" is saved as "0", which is the index of Basic among the four profile
        ' options that StartTests checks.
        Assert.Equal("0", Setting("4902\Install", "ProductProfil"))
        Assert.Equal("-1", Setting("4902\Install", "IsWizConfigured"))
        ' No telephony location was current, so the save made one.
        Assert.Equal(1, ReadValue(Registry.LocalMachine, "Software\Microsoft\Windows\CurrentVersion\Telephony\Locations", "CurrentID"))
    End Sub

    <Fact>
    Public Sub AMissingEntryIsLoggedAndAnOutOfRangeProfileBecomesTeam()
        ' This is the same file without port=, and with Profil=7.
        WriteIni("[LDAP]", "host=ldap.example", "base=o=example", "login=reader", "password=secret", "show_path=\tools", "show_application=show.exe",
                 "[ADDRESS]", "Hostname=localhost",
                 "[PIMPHONY]", "Edn=1001", "Profil=7")
        Try
            Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSPort", CStr(StandIn.FreePort()))
            ' The result of RunMain is not asserted; only the registry values and the log are
            ' checked.
            RunMain(Sub() Assert.Fail("the silent run shows no window"))
        Finally
            IO.File.Delete(mIniFile)
        End Try
        ' Profile 7 is outside the option indexes 0 to 3 and is saved as "2", the index of Team.
        Assert.Equal("2", Setting("4902\Install", "ProductProfil"))
        Assert.Equal("ldap.example", Setting("4902\popup\ldap", "server"))
        ' The rest of the LDAP section is still saved without the port, but advDialbyName is not
        ' written.
        Assert.Null(Setting("4902\popup\ldap", "advDialbyName"))
        ' The log is named error_<user>.log inside DataPath. Backslashes become slashes for the
        ' Unix file system that these tests run on under mono.
        Dim log As String = IO.File.ReadAllText(IO.Path.Combine(DataPath().Replace("\", "/"), "error_" & GetUserName() & ".log"))
        ' A log entry is the caller's name, a tab, then the message.
        Assert.Contains("SubMain.Main" & vbTab & "The port Ldap field must be filled", log)
    End Sub
    <Fact>
    Public Sub WithCentralServicesTheFirstRunConnectsAndOpensTheWizardOnTheAddress()
        WriteIni("[ADDRESS]", "Hostname=localhost", "[PIMPHONY]", "Edn=1001", "Profil=pro")
        ' The Using block ends after the Finally, so the ini is deleted before the server process
        ' is killed and its data copy removed.
        Using server As New StandIn
            Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSPort", CStr(server.Port))
            Try
                ' Unlike the silent runs, the message loop runs here with the wizard shown.
                Assert.True(RunMain(
                    Sub()
                        Dim form As frmWizard = frmWizard.DefInstance
                        Assert.True(form.Visible)
                        Assert.Equal("fraStepIP", ShownStep(form))
                        ' The wizard opens on the address step with the ini's Hostname already
                        ' filled in.
                        Assert.Equal("localhost", form.txtIPAddress.Text)
                        Assert.Equal(cCentralServices.CS_NORMALMODE, oCentralServices.Mode)
                        ' "pro" maps to "1", the second profile option.
                        Assert.Equal("1", form.mvarProfile)
                    End Sub))
            Finally
                IO.File.Delete(mIniFile)
            End Try
        End Using
    End Sub
End Class
