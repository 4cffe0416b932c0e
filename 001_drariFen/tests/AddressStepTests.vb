''' <summary>The PBX address step, Back and Cancel.</summary>
<Collection("wizard")>
Public Class AddressStepTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so ClearRegistry runs before each one; the
    ''' shared "wizard" collection keeps these classes from running at the same time, since they all
    ''' use the registry and frmWizard.DefInstance.
    ''' </summary>
    Public Sub New()
        ClearRegistry()
    End Sub

    <Fact>
    Public Sub LanAndWanKeepTheirAddressesAndTheSecureBoxSwitchesThePorts()
        ' Both saved addresses are seeded with LAN_Secure "0". The test then expects an unsecured
        ' LAN side on port 80 and a secured WAN side on ports 50443 and 443.
        Using switching As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\EasySwitching")
            switching.SetValue("LAN_IP", "pbx.lan")
            switching.SetValue("WAN_IP", "pbx.wan")
            switching.SetValue("LAN_Secure", "0")
        End Using
        ' With IsWizConfigured "-1", the address step is expected to open already filled from the
        ' EasySwitching values instead of blank.
        Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\Install").SetValue("IsWizConfigured", "-1")
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                Click(form.cmdNavNext)
                Assert.Equal("pbx.lan", form.txtIPAddress.Text)
                Assert.False(form.ConnectionModeCheckBox.Checked)
                Assert.Equal({"80"}, form.PortNumberCombo.Items.Cast(Of String)().ToArray())
                ' Index 1 is the WAN entry. Switching to it must change the address, tick and lock
                ' the secure box, hide cmdIpDetect and replace the port list.
                form.cmbLanWanSelect.SelectedIndex = 1
                Assert.Equal("pbx.wan", form.txtIPAddress.Text)
                Assert.True(form.ConnectionModeCheckBox.Checked)
                Assert.False(form.ConnectionModeCheckBox.Enabled)
                Assert.False(form.cmdIpDetect.Visible)
                Assert.Equal({"50443", "443"}, form.PortNumberCombo.Items.Cast(Of String)().ToArray())
                ' The combo is expected to drop the non-digit: "8443x" becomes "8443".
                form.PortNumberCombo.Text = "8443x"
                Assert.Equal("8443", form.PortNumberCombo.Text)
            End Sub))
    End Sub

    <Fact>
    Public Sub DetectListsTheDiscoveredMainBoards()
        ' Detection is expected to list the names from DETECSRV_ADDRESSES in the same order and
        ' select the first one.
        Environment.SetEnvironmentVariable("DETECSRV_ADDRESSES", "pbx1.local,pbx2.local")
        Try
            Assert.True(RunMain(
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    Click(form.cmdNavNext)
                    Click(form.cmdIpDetect)
                    Assert.Equal({"pbx1.local", "pbx2.local"}, form.txtIPAddress.Items.Cast(Of String)().ToArray())
                    Assert.Equal("pbx1.local", form.txtIPAddress.Text)
                End Sub))
        Finally
            ' This is reset in Finally so that a failed assertion still leaves the process
            ' variable cleared for later tests.
            Environment.SetEnvironmentVariable("DETECSRV_ADDRESSES", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub BackReturnsToThePreviousStepAndCancelLeavesWithoutSaving()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                Click(form.cmdNavNext)
                Click(form.cmdNavBack)
                Assert.Equal("fraStepIntro", ShownStep(form))
                Click(form.cmdNavCancel)
                Assert.True(form.IsDisposed)
            End Sub))
        ' This is checked after RunMain returns. Cancel must have closed the form without writing
        ' IsWizConfigured, which the constructor left absent.
        Assert.Null(ReadValue(Registry.CurrentUser, "Software\Lormevan\4902\Install", "IsWizConfigured"))
    End Sub
End Class
