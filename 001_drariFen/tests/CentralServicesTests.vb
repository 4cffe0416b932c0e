''' <summary>How the wizard meets Central Services: absent, over https, through a given session.</summary>
<Collection("wizard")>
Public Class CentralServicesTests
    ''' <summary>
    ''' The registry is cleared before each test, as in the other wizard classes.
    ''' </summary>
    Public Sub New()
        ClearRegistry()
    End Sub

    <Fact>
    Public Sub WithoutCentralServicesNextLeadsToTheWarningStep()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                ' StandIn.FreePort() gives a port on which this test starts no server, so the
                ' Central Services call has nothing to reach.
                NextFromAddress(form, False, StandIn.FreePort())
                Assert.Equal("fraStepBadIP", ShownStep(form))
                Assert.StartsWith("Central Services do not exist", form.ModeRestreintTitre.Text)
                ' Besides the warning step, the failure must leave the shared oCentralServices
                ' object in CS_GRADUATEDMODE.
                Assert.Equal(cCentralServices.CS_GRADUATEDMODE, oCentralServices.Mode)
            End Sub))
    End Sub

    <Fact>
    Public Sub TheSecureModeReachesCentralServicesOverHttps()
        ' The StandIn server is built with secure:=True and the secure box is ticked, so the
        ' wizard can only reach the phone number step over https.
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
    Public Sub AWebServerThatIsNoCentralServicesLeadsToTheWarningStep()
        Dim port As Integer = StandIn.FreePort()
        ' A plain HttpListener on a free port answers every request with the same HTML page. The
        ' wizard must recognise that this reply is not Central Services.
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        ' IsBackground keeps a thread still blocked in GetContext from holding the test process
        ' open.
        Dim server As New Threading.Thread(
            Sub()
                Dim page As Byte() = Text.Encoding.ASCII.GetBytes("<html><body>It works</body></html>")
                Try
                    ' The loop ends only when listener.Close in the Finally block makes GetContext
                    ' throw. The Catch then lets the thread return.
                    While True
                        Dim context As Net.HttpListenerContext = listener.GetContext()
                        context.Response.ContentType = "text/html"
                        context.Response.OutputStream.Write(page, 0, page.Length)
                        context.Response.Close()
                    End While
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        server.Start()
        Try
            Assert.True(RunMain(
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    NextFromAddress(form, False, port)
                    Assert.Equal("fraStepBadIP", ShownStep(form))
                    Assert.Equal(cCentralServices.CS_GRADUATEDMODE, oCentralServices.Mode)
                End Sub))
        Finally
            listener.Close()
        End Try
    End Sub

    ''' <summary>Runs the wizard as Main does for "-s:session -u:user", with the PBX address and port stored.</summary>
    Private Shared Sub RunWithSession(ByVal server As StandIn, ByVal session As String, ByVal user As String, ByVal check As Action)
        ' SwitchName and CSPort give the wizard the stored address and port, so no address step is
        ' needed before the session is used.
        Registry.CurrentUser.CreateSubKey("Software\Lormevan\TSpi_CSTA").SetValue("SwitchName", "localhost")
        Registry.CurrentUser.CreateSubKey("Software\Lormevan\4902\AOCPhone\Settings").SetValue("CSPort", CStr(server.Port))
        gsAocCSSessionId = session
        gsAocCSSessionUser = user
        Try
            Assert.True(RunForm(check))
        Finally
            ' The session globals are shared module state. They are cleared in Finally so later
            ' tests start without a session.
            gsAocCSSessionId = Nothing
            gsAocCSSessionUser = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ASessionGivenAtTheStartSkipsTheLogin()
        Using server As New StandIn
            ' A real session id is obtained from the StandIn server through the generated proxy
            ' before the wizard starts. The user name passed alongside is "jdupont", not the login
            ' "1001".
            Dim proxy As New GallaRen.OxoService.XmlOxoService With {.Url = "http://localhost:" & server.Port & "/services/XmlOxo"}
            RunWithSession(server, proxy.login("1001", "1234").sessionId, "jdupont",
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    ' With an accepted session, the intro text changes and Cancel is hidden. Next
                    ' skips the login and lands on dialing properties with phone set 1001, taken
                    ' from the session.
                    Assert.StartsWith("The wizard detected that your system administrator changed your settings", form._lblStep_0.Text)
                    Assert.False(form.cmdNavCancel.Visible)
                    Click(form.cmdNavNext)
                    Assert.Equal("fraStepDialingProperties", ShownStep(form))
                    Assert.Equal("1001", form.mvarPhoneSetNumber)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub ARejectedSessionSendsTheUserToTheLogin()
        Using server As New StandIn
            ' "bogus0000" was never issued by the server, so Central Services is expected to
            ' reject it.
            RunWithSession(server, "bogus0000", "1001",
                Sub()
                    Dim form As frmWizard = frmWizard.DefInstance
                    ' Message boxes are captured before clicking, so the empty list proves that a
                    ' rejected session falls back to the login step without showing any box.
                    Dim boxes As Collections.Generic.List(Of String) = AnswerMessageBoxes()
                    Click(form.cmdNavNext)
                    Assert.Empty(boxes)
                    Assert.Equal("fraStepPhoneNumber", ShownStep(form))
                    Assert.Equal(3, form.cmbPhoneNumber.Items.Count)
                End Sub)
        End Using
    End Sub
End Class
