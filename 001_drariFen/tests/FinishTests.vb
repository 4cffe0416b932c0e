''' <summary>The last steps: dialing properties, the summary, and everything Finish writes.</summary>
<Collection("wizard")>
Public Class FinishTests
    Implements IDisposable

    ''' <summary>
    ''' This is the Windows telephony locations key. SetLocation writes Location4 under it and makes
    ''' that location current.
    ''' </summary>
    Private Const LOCATIONS As String = "Software\Microsoft\Windows\CurrentVersion\Telephony\Locations"
    ''' <summary>
    ''' Each test instance owns one StandIn server, and xUnit calls Dispose after the test to shut
    ''' it down.
    ''' </summary>
    Private ReadOnly mServer As New StandIn

    Public Sub New()
        ClearRegistry()
        Using install As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Lormevan\4902\Install")
            install.SetValue("4902ShortName", "Client")
            install.SetValue("Version", "4.2")
            install.SetValue("Build", "17")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mServer.Dispose()
    End Sub

    ''' <summary>
    ''' Country and CurrentID are written as DWords. CurrentID 4 points the wizard at the Location4
    ''' subkey written just above.
    ''' </summary>
    Private Shared Sub SetLocation(ByVal areaCode As String, ByVal country As Integer, ByVal outside As String, ByVal longDistance As String)
        Using location As RegistryKey = Registry.LocalMachine.CreateSubKey(LOCATIONS & "\Location4")
            location.SetValue("AreaCode", areaCode)
            location.SetValue("Country", country, RegistryValueKind.DWord)
            location.SetValue("OutsideAccess", outside)
            location.SetValue("LongDistanceAccess", longDistance)
        End Using
        Registry.LocalMachine.CreateSubKey(LOCATIONS).SetValue("CurrentID", 4, RegistryValueKind.DWord)
    End Sub

    ''' <summary>From the intro to the profile step, logged in on the stand-in.</summary>
    Private Sub LogInToTheProfile(ByVal form As frmWizard, ByVal entry As String, ByVal password As String)
        NextFromAddress(form, False, mServer.Port)
        LogIn(form, entry, password)
        Assert.Equal("fraStepProfile", ShownStep(form))
    End Sub

    ''' <summary>
    ''' The fields are returned in a fixed order: area code, country, local access, long distance,
    ''' PBX prefix. The expected arrays in the tests follow this order.
    ''' </summary>
    Private Shared Function DialingCodes(ByVal form As frmWizard) As String()
        Return {form.lbareacode.Text, form.lbcountry.Text, form.lblocalaccesscode.Text, form.lbdistanceaccesscode.Text, form.lbprefixepbx.Text}
    End Function

    ''' <summary>
    ''' The value is read from HKCU, with "Software\" put in front of the given key.
    ''' </summary>
    Private Shared Function Setting(ByVal key As String, ByVal name As String) As Object
        Return ReadValue(Registry.CurrentUser, "Software\" & key, name)
    End Function

    <Fact>
    Public Sub APhoneSetUserIsSavedAndTheNextRunStartsFromIt()
        ' This location has area code 1, country 44, outside access 9 and long distance 00. The
        ' PBX prefix field is expected to show "9" as well.
        SetLocation("1", 44, "9", "00")
        ' Port 0 lets the system choose a free port. Its number goes into CSSupervPort and is
        ' expected back in both CSSupervPort and LAN_EventPort after Finish. The listener keeps
        ' the port taken until Stop.
        Dim supervision As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        supervision.Start()
        Dim supervisionPort As String = CStr(CType(supervision.LocalEndpoint, Net.IPEndPoint).Port)
        Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSSupervPort", supervisionPort)
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                LogInToTheProfile(form, "Dupont Jean (1001)", "1234")
                ' Choosing _OptionProfile_2 is expected to show "Profile: Team" and to save "2" as
                ' both PhoneMode and ProductProfil.
                form._OptionProfile_2.Checked = True
                Click(form.cmdNavNext)
                Assert.Equal("fraStepDialingProperties", ShownStep(form))
                Assert.Equal({"1", "44", "9", "00", "9"}, DialingCodes(form))
                ' The location is unchanged, so clicking cmdDialingProperties must leave the five
                ' codes as they were.
                Click(form.cmdDialingProperties)
                Assert.Equal({"1", "44", "9", "00", "9"}, DialingCodes(form))
                Click(form.cmdNavNext)
                Assert.Equal("fraStepFinish", ShownStep(form))
                ' The first line joins the HKLM Install values: "Client", "4.2" and "Build 17".
                Assert.Equal("  Client 4.2 Build 17" & vbNewLine &
                             "  PBX (LAN): localhost" & vbNewLine &
                             "  Your phone number: 1001" & vbNewLine &
                             "  Profile: Team" & vbNewLine &
                             "  Area Code: 1" & vbNewLine &
                             "  Country: 44" & vbNewLine &
                             "  Local Access Code: 9" & vbNewLine &
                             "  Long Distance Access Code: 00" & vbNewLine &
                             "  PBX Prefixe: 9", form.lbfinishsettings.Text)
                Click(form.cmdNavFinish)
            End Sub))
        supervision.Stop()
        Dim settings As String = "Lormevan\4902\AOCPhone\Settings"
        ' Each expected value matches the registry name at the same position. For example, CSHttps
        ' is "0" because the secure box was left unticked.
        Assert.Equal({CStr(mServer.Port), "0", supervisionPort, "2", "1", "1001", "1234", "localhost", "1001", "R10.3", "IP Touch 4038", "5"},
                     {"CSPort", "CSHttps", "CSSupervPort", "PhoneMode", "CSUse", "CSLogin", "MBPKEY", "CSIpAddress", "CurrentEDN", "CSPBXRelease", "CSUserSetType", "CSUserVmailNotifOption"}.Select(Function(n) Setting(settings, n)).ToArray())
        Assert.Equal("2", Setting("Lormevan\4902\Install", "ProductProfil"))
        Assert.Equal("-1", Setting("Lormevan\4902\Install", "IsWizConfigured"))
        Assert.Equal("1001", Setting("Lormevan\4902\DrariFen\Settings", "EdnSet"))
        Assert.Equal("LORMEVAN - 1001", Setting("Lormevan\4902\AOCDial\Preference", "Preferred Line"))
        Assert.Equal("0", Setting("Lormevan\4902\AOCDial\Settings", "ExtHandsetvisible"))
        Assert.Equal("localhost", Setting("Lormevan\TSpi_CSTA", "SwitchName"))
        Assert.NotNull(Registry.CurrentUser.OpenSubKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\1001"))
        Assert.Equal({"localhost", CStr(mServer.Port), "0", supervisionPort}, {"LAN_IP", "LAN_Port", "LAN_Secure", "LAN_EventPort"}.Select(Function(n) Setting("Lormevan\4902\AOCPhone\EasySwitching", n)).ToArray())
        Assert.Equal("1", Setting(settings, "LaunchMinimized"))
        Assert.EndsWith("aocphone.exe""", CStr(Setting("Microsoft\Windows\CurrentVersion\Run", "aocphone")))
        ' The regex uses (.|\n)* because "." does not match a newline by default. The installed
        ' version "4.2.17" joins Version "4.2" and Build "17" with a dot.
        Assert.Matches("<loginName>jdupont</loginName>(.|\n)*<pimphony_profil>2</pimphony_profil>(.|\n)*<pimphony_installedVersion>4.2.17</pimphony_installedVersion>\s*<pimphony_currentVersion>4.2.17</pimphony_currentVersion>\s*<pimphony_state>7</pimphony_state>(.|\n)*<rights>6</rights>", mServer.Data)

        ' A second run reads what Finish saved. The intro repeats the summary lines, and the
        ' address step is prefilled with localhost, no secure box and the saved CSPort.
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                Assert.Contains("  PBX (LAN): localhost" & vbNewLine & "  Your phone number: 1001" & vbNewLine & "  Profile: Team", form.lbIntro.Text)
                Click(form.cmdNavNext)
                Assert.Equal("localhost", form.txtIPAddress.Text)
                Assert.False(form.ConnectionModeCheckBox.Checked)
                Assert.Equal(CStr(mServer.Port), form.PortNumberCombo.Text)
            End Sub))
    End Sub

    <Fact>
    Public Sub AVoipUserWithoutALocationGetsOneAndIsSavedWithHisBoardAndAudioFile()
        ' The file holds "sound_card". After Finish it is expected to have the machine name
        ' inserted after "sound_", so on a machine named PC1 it becomes "sound_PC1card".
        Dim audioFile As String = IO.Path.Combine(AppPath(), "audioFile.txt")
        IO.File.WriteAllText(audioFile, "sound_card")
        Try
            Assert.True(RunMain(
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    LogInToTheProfile(form, "Leroy Paul (1003)", "4321")
                    ' User 1003 is expected to arrive with profile option 3 already selected and
                    ' the set type shown as "Multimedia PC-based set".
                    Assert.True(form._OptionProfile_3.Checked)
                    Assert.Equal("Multimedia PC-based set", form.lbPhoneSetType.Text)
                    Click(form.cmdNavNext)
                    ' No location was seeded, so the codes are expected to read 0, 33, 0, 0, 0,
                    ' and Finish is expected to make location 1 current. Cancel is disabled on
                    ' this step.
                    Assert.Equal({"0", "33", "0", "0", "0"}, DialingCodes(form))
                    Assert.False(form.cmdNavCancel.Enabled)
                    Click(form.cmdNavNext)
                    Assert.Contains("  VoIP board: 127.0.0.1" & vbNewLine & "  Your phone number: 1003" & vbNewLine & "  Profile: Operator", form.lbfinishsettings.Text)
                    ' Unticking startup launch is expected to save LaunchMinimized "0" and leave
                    ' no aocphone entry under Run.
                    form.chkLaunchAtPCStartup.Checked = False
                    Click(form.cmdNavFinish)
                End Sub))
            Assert.Equal(Text.Encoding.ASCII.GetBytes("sound_" & Environment.MachineName & "card"), IO.File.ReadAllBytes(audioFile))
        Finally
            IO.File.Delete(audioFile)
        End Try
        ' CurrentID 1, instead of an absent value, shows that the wizard wrote a location of its
        ' own.
        Assert.Equal(1, ReadValue(Registry.LocalMachine, LOCATIONS, "CurrentID"))
        Assert.Equal("127.0.0.1", Setting("Lormevan\TSpi_CSTA\Provider", "IpAddress"))
        Assert.Equal("1003", Setting("Lormevan\TSpi_CSTA\Provider", "EdnIP"))
        Assert.Equal("1003", Setting("Lormevan\4902\DrariFen\Settings", "EdnIP"))
        Assert.Equal("1", Setting("Lormevan\4902\AOCDial\Settings", "ExtHandsetvisible"))
        Assert.Null(Setting("Lormevan\4902\AOCDial\Settings", "ExtHandSet"))
        Assert.Equal("1", Registry.CurrentUser.OpenSubKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\1003").GetValue("IPKey"))
        Assert.Equal("00-11-22-33-44-55", Setting("Lormevan\Lormevan UASig\Global", "MAC Address"))
        Assert.Equal("3", Setting("Lormevan\4902\AOCPhone\Settings", "PhoneMode"))
        Assert.Equal("3", Setting("Lormevan\4902\Install", "ProductProfil"))
        Assert.Equal("0", Setting("Lormevan\4902\AOCPhone\Settings", "LaunchMinimized"))
        Assert.Null(Setting("Microsoft\Windows\CurrentVersion\Run", "aocphone"))
    End Sub

    <Fact>
    Public Sub ACentralServicesErrorAtFinishIsShownAndTheSaveGoesOn()
        SetLocation("1", 44, "9", "00")
        ' The list is declared outside the lambda so it can be checked after RunMain has returned.
        Dim messages As Collections.Generic.List(Of String) = Nothing
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                messages = AnswerMessageBoxes()
                LogInToTheProfile(form, "Dupont Jean (1001)", "1234")
                ' Disposing the server makes the Central Services call at Finish fail. Finish is
                ' clicked straight from the profile step, without choosing a profile option.
                mServer.Dispose()
                Click(form.cmdNavFinish)
            End Sub))
        ' Exactly one box is expected, holding the -103 ConnectionFailed text. The assertions
        ' after it show that the registry save still completes.
        Assert.Equal({"Central Services connection error. Contact your telephony administrator." & vbCrLf & "(-103 ERROR - ConnectionFailed)"}, messages.ToArray())
        Assert.Equal("-1", Setting("Lormevan\4902\Install", "IsWizConfigured"))
        ' No profile option was clicked in this test, and ProductProfil is expected to be "1".
        Assert.Equal("1", Setting("Lormevan\4902\Install", "ProductProfil"))
    End Sub
    <Fact>
    Public Sub InAdminModeTheSwitchAndPreferredLinesAreWrittenForTheMachine()
        SetLocation("1", 44, "9", "00")
        ' The HKLM Provider key is seeded with EdnIP and IPKey so the test can check that admin
        ' mode removes IPKey from it.
        Using provider As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Lormevan\TSpi_CSTA\Provider")
            provider.SetValue("EdnIP", "1003")
            provider.SetValue("IPKey", "1")
        End Using
        ' As Main does for "-a".
        bAdminMode = True
        ' bAdminMode is a shared global and RunForm starts the form directly. The flag is reset in
        ' Finally so later tests run in user mode.
        Try
            Assert.True(RunForm(
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    LogInToTheProfile(form, "Dupont Jean (1001)", "1234")
                    Click(form.cmdNavFinish)
                End Sub))
        Finally
            bAdminMode = False
        End Try
        Assert.Equal("localhost", ReadValue(Registry.LocalMachine, "Software\Lormevan\TSpi_CSTA", "SwitchName"))
        Assert.Null(ReadValue(Registry.LocalMachine, "Software\Lormevan\TSpi_CSTA\Provider", "IPKey"))
        Assert.NotNull(Registry.LocalMachine.OpenSubKey("Software\Lormevan\TSpi_CSTA\PreferredEDNs\1001"))
        ' In admin mode, SwitchName and PreferredEDNs are expected only under HKLM. CSIpAddress is
        ' still expected under HKCU.
        Assert.Null(Setting("Lormevan\TSpi_CSTA", "SwitchName"))
        Assert.Equal("localhost", Setting("Lormevan\4902\AOCPhone\Settings", "CSIpAddress"))
    End Sub
End Class
