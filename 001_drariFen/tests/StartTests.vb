''' <summary>The start of the program: Main, its options and the intro step.</summary>
<Collection("wizard")>
Public Class StartTests
    ''' <summary>
    ''' ClearRegistry runs before every test, since each test gets a new instance.
    ''' </summary>
    Public Sub New()
        ClearRegistry()
    End Sub

    <Fact>
    Public Sub StartOpensTheIntroStepWithTheWizardTextsAndCopiesTheMachineSettings()
        ' Machine-wide lang and Help values are set here. Main copies them into the user's
        ' settings, which the last two asserts check.
        Registry.LocalMachine.CreateSubKey("Software\Lormevan\4902\Install").SetValue("lang", "4")
        Registry.LocalMachine.CreateSubKey("Software\Lormevan\4902\Install").SetValue("Help", "1")
        ' The result is kept and asserted after the run, so the copied settings can be checked
        ' once Main has ended.
        Dim ran As Boolean = RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                Assert.True(form.Visible)
                Assert.Equal("fraStepIntro", ShownStep(form))
                Assert.Equal("PIMphony Configuration Wizard", form.Text)
                Assert.StartsWith("Welcome to the PIMphony Configuration Wizard", form._lblStep_0.Text)
                Assert.Equal({"Basic", "Pro", "Team", "Operator"}, {form._OptionProfile_0.Text, form._OptionProfile_1.Text, form._OptionProfile_2.Text, form._OptionProfile_3.Text})
                ' Back is disabled on the first step.
                Assert.False(form.cmdNavBack.Enabled)
                ' The built-in language list gives Hungarian the charset 238.
                Assert.Equal(238, CInt(form.fraStepDefaultPassword.Font.GdiCharSet))
            End Sub)
        Assert.True(ran)
        Assert.Equal("4", ReadValue(Registry.CurrentUser, "Software\Lormevan\4902\AOCPhone\Settings", "lang"))
        Assert.Equal("1", ReadValue(Registry.CurrentUser, "Software\Lormevan\4902\AOCPhone\Settings", "Help"))
    End Sub

    <Fact>
    Public Sub TheCustomImageBesideTheProgramIsShownOnTheIntro()
        ' An AWindow.bmp beside the program replaces the wizard's own image. The unusual 120 by
        ' 300 size tells them apart.
        Dim image As String = IO.Path.Combine(AppPath(), "AWindow.bmp")
        Using custom As New Drawing.Bitmap(120, 300)
            custom.Save(image, Drawing.Imaging.ImageFormat.Bmp)
        End Using
        Try
            Assert.True(RunMain(Sub() Assert.Equal(New Drawing.Size(120, 300), frmWizard.DefInstance.imgWizard.Image.Size)))
        Finally
            IO.File.Delete(image)
        End Try
    End Sub

    <Fact>
    Public Sub ASecondStartOfTheSameUserEndsWithoutAWindow()
        ' True makes this thread own the per-user mutex that the wizard takes, so Main finds
        ' another start of the same user and ends.
        Using held As New Threading.Mutex(True, "MyaocWizardMutex" & Environment.UserName)
            Assert.False(RunMain(Sub() Assert.Fail("no window expected")))
            ' The mutex is released on this thread because this thread acquired it. RunMain ran
            ' Main on a thread of its own.
            held.ReleaseMutex()
        End Using
        ' No settings were copied, so the second start ended before any setup.
        Assert.Null(ReadValue(Registry.CurrentUser, "Software\Lormevan\4902\AOCPhone\Settings", "lang"))
    End Sub

    <Fact>
    Public Sub NextFromTheIntroShowsTheAddressStep()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                ' Click asserts that the button is enabled and visible before pressing it.
                Click(form.cmdNavNext)
                Assert.Equal("fraStepIP", ShownStep(form))
                Assert.Equal({"PBX name or IP address (LAN)", "PBX name or IP address (WAN)"}, form.cmbLanWanSelect.Items.Cast(Of String)().ToArray())
                Assert.Equal(0, form.cmbLanWanSelect.SelectedIndex)
                Assert.True(form.ConnectionModeCheckBox.Checked)
                Assert.Equal({"443"}, form.PortNumberCombo.Items.Cast(Of String)().ToArray())
                ' The address step opens on LAN, with the secure box checked and port 443 as the
                ' only choice.
                Assert.Equal("443", form.PortNumberCombo.Text)
            End Sub))
    End Sub

    <Fact>
    Public Sub OptionCStoresTheSwitchAndProviderAddressesWithoutAWindow()
        ' Option -c ends without a window, so it runs as its own process with up to 60 seconds to
        ' finish.
        Using program As Diagnostics.Process = StartProgram("-c sw1 127.0.0.1")
            Assert.True(program.WaitForExit(60000))
        End Using
        ' The other process wrote the values, so they are read from the values.xml files of its
        ' LocalMachine hive.
        Assert.Equal("sw1", ReadRegistryFile(LocalMachineFolder, "Software\Lormevan\TSpi_CSTA", "SwitchName"))
        Assert.Equal("127.0.0.1", ReadRegistryFile(LocalMachineFolder, "Software\Lormevan\TSpi_CSTA\Provider", "IpAddress"))
    End Sub

    <Fact>
    Public Sub OptionForceOpensTheWizard()
        Using program As Diagnostics.Process = StartProgram("-force")
            Try
                Dim deadline As Date = Now.AddSeconds(60)
                ' The loop polls every 500 ms and stops on the window, on the 60-second deadline,
                ' or when the program has exited.
                Do Until WindowShown("Configuration Wizard") OrElse Now > deadline OrElse program.HasExited
                    Threading.Thread.Sleep(500)
                Loop
                ' The check is repeated because the loop may have ended on the deadline or on exit
                ' rather than on the window.
                Assert.True(WindowShown("Configuration Wizard"))
            Finally
                ' The wizard keeps waiting for the user, so a process still running is killed.
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub
End Class
