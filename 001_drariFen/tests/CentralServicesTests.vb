''' <summary>How the wizard meets Central Services: absent, over https, through a given session.</summary>
<Collection("wizard")>
Public Class CentralServicesTests
    Public Sub New()
        ClearRegistry()
    End Sub

    Private Shared Sub NextFromAddress(ByVal form As frmWizard, ByVal secure As Boolean, ByVal port As Integer)
        Click(form.cmdNavNext)
        form.txtIPAddress.Text = "localhost"
        form.ConnectionModeCheckBox.Checked = secure
        form.PortNumberCombo.Text = CStr(port)
        Click(form.cmdNavNext)
    End Sub

    <Fact>
    Public Sub WithoutCentralServicesNextLeadsToTheWarningStep()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                NextFromAddress(form, False, StandIn.FreePort())
                Assert.Equal("fraStepBadIP", ShownStep(form))
                Assert.StartsWith("Central Services do not exist", form.ModeRestreintTitre.Text)
                Assert.Equal(cCentralServices.CS_GUADUATEDMODE, oCentralServices.Mode)
            End Sub))
    End Sub

    <Fact>
    Public Sub TheSecureModeReachesCentralServicesOverHttps()
        Using server As New StandIn(secure:=True)
            Assert.True(RunMain(
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    NextFromAddress(form, True, server.Port)
                    Assert.Equal("fraStepPhoneNumber", ShownStep(form))
                    Assert.Equal(3, form.cmbPhoneNumber.Items.Count)
                End Sub))
        End Using
    End Sub

    <Fact>
    Public Sub ASessionGivenAtTheStartSkipsTheLogin()
        Using server As New StandIn
            Dim proxy As New GallaRen.OxoService.XmlOxoService With {.Url = "http://localhost:" & server.Port & "/services/XmlOxo"}
            Dim session As String = proxy.login("1001", "1234").sessionId
            Registry.CurrentUser.CreateSubKey("Software\Lormevan\TSpi_CSTA").SetValue("SwitchName", "localhost")
            Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSPort", CStr(server.Port))
            ' As Main does for "-s:<session> -u:<user>".
            gsAocCSSessionId = session
            gsAocCSSessionUser = "jdupont"
            Try
                Assert.True(RunForm(
                    Sub()
                        Dim form As frmWizard = frmWizard.DefInstance
                        Assert.StartsWith("The wizard detected that your system administrator changed your settings", form._lblStep_0.Text)
                        Assert.False(form.cmdNavCancel.Visible)
                        Click(form.cmdNavNext)
                        Assert.Equal("fraStepDialingProperties", ShownStep(form))
                        Assert.Equal("1001", form.mvarPhoneSetNumber)
                    End Sub))
            Finally
                gsAocCSSessionId = Nothing
                gsAocCSSessionUser = Nothing
            End Try
        End Using
    End Sub
End Class
