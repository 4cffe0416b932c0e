Imports System.Runtime.ExceptionServices
Imports System.Xml.Linq

''' <summary>
''' Runs the wizard as the program does, in this process or as its own process, with the
''' registry hives of this run (HOME and MONO_REGISTRY_PATH are set by the test command).
''' </summary>
Friend Module Wizard
    Public ReadOnly ProgramFolder As String = IO.Path.GetDirectoryName(GetType(SubMain).Assembly.Location)

    ''' <summary>Removes everything the wizard keeps in both hives.</summary>
    Public Sub ClearRegistry()
        SubMain.oCentralServices = Nothing
        For Each hive As RegistryKey In {Registry.CurrentUser, Registry.LocalMachine}
            For Each name As String In {"Software\Lormevan", "Software\Microsoft\Windows\CurrentVersion\Telephony", "Software\Microsoft\Windows\CurrentVersion\Run"}
                Try
                    hive.DeleteSubKeyTree(name)
                Catch ex As ArgumentException
                End Try
            Next
        Next
        For Each name As String In {"confdirect.ini", "confTapi21.ini"}
            IO.File.Delete(IO.Path.Combine(ProgramFolder, name))
        Next
    End Sub

    Public Function ReadValue(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String) As Object
        Using k As RegistryKey = hive.OpenSubKey(key)
            If k Is Nothing Then Return Nothing
            Return k.GetValue(name)
        End Using
    End Function

    ''' <summary>
    ''' Calls SubMain.Main on a thread of its own; once its message loop is idle, check runs and
    ''' every open form is closed, which ends Main. Returns whether the message loop ran.
    ''' </summary>
    Public Function RunMain(ByVal check As Action) As Boolean
        Return RunOnOwnThread(AddressOf SubMain.Main, check)
    End Function

    ''' <summary>Runs the wizard's form as Main ends for an interactive start: hidden when a session is given, then Run.</summary>
    Public Function RunForm(ByVal check As Action) As Boolean
        Return RunOnOwnThread(
            Sub()
                gbRunInteractive = True
                If gsAocCSSessionId IsNot Nothing Then frmWizard.DefInstance.Visible = False
                Application.Run(frmWizard.DefInstance)
            End Sub, check)
    End Function

    Private Function RunOnOwnThread(ByVal start As Action, ByVal check As Action) As Boolean
        Dim failure As Exception = Nothing
        Dim ran As Boolean = False
        Dim thread As New Threading.Thread(
            Sub()
                Dim handler As EventHandler = Nothing
                handler = Sub(sender, e)
                              RemoveHandler Application.Idle, handler
                              ran = True
                              Try
                                  check()
                              Catch ex As Exception
                                  failure = ex
                              End Try
                              For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                  f.Close()
                              Next
                          End Sub
                AddHandler Application.Idle, handler
                Try
                    ' The mutex of an earlier run in this process is released once collected.
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    start()
                Catch ex As Exception
                    failure = ex
                End Try
                RemoveHandler Application.Idle, handler
            End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        If Not thread.Join(120000) Then Throw New TimeoutException("the wizard did not end")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Return ran
    End Function

    ''' <summary>
    ''' Answers every message box of the wizard's thread while it is open, keeping its text in
    ''' the returned list.
    ''' </summary>
    Public Function AnswerMessageBoxes() As Collections.Generic.List(Of String)
        Dim texts As New Collections.Generic.List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                    box.Close()
                Next
            End Sub
        timer.Start()
        Return texts
    End Function

    ''' <summary>The step frame on show: steps not yet shown wait off the form, shown ones are hidden.</summary>
    Public Function ShownStep(ByVal form As frmWizard) As String
        Return String.Join(",", form.Controls.OfType(Of Panel)().Where(Function(p) p.Name.StartsWith("fraStep") AndAlso p.Visible AndAlso p.Left = 0).Select(Function(p) p.Name))
    End Function

    ''' <summary>Clicks a button of the wizard as the user does.</summary>
    Public Sub Click(ByVal button As Button)
        Assert.True(button.Enabled AndAlso button.Visible, button.Name & " cannot be clicked")
        button.PerformClick()
    End Sub

    ''' <summary>From the intro through the address step: PBX localhost, the secure box and port as given.</summary>
    Public Sub NextFromAddress(ByVal form As frmWizard, ByVal secure As Boolean, ByVal port As Integer)
        Click(form.cmdNavNext)
        form.txtIPAddress.Text = "localhost"
        form.ValidateChildren()
        form.ConnectionModeCheckBox.Checked = secure
        form.PortNumberCombo.Text = CStr(port)
        Click(form.cmdNavNext)
    End Sub

    ''' <summary>On the phone step: the user list's entry and the password, then Next.</summary>
    Public Sub LogIn(ByVal form As frmWizard, ByVal entry As String, ByVal password As String)
        form.cmbPhoneNumber.Text = entry
        form.txtPhonePassword.Text = password
        Click(form.cmdNavNext)
    End Sub

    ''' <summary>Starts drariFen.exe with the given arguments as its own process.</summary>
    Public Function StartProgram(ByVal arguments As String) As Diagnostics.Process
        Dim info As New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(ProgramFolder, "drariFen.exe") & """ " & arguments)
        info.UseShellExecute = False
        info.WorkingDirectory = ProgramFolder
        Return Diagnostics.Process.Start(info)
    End Function

    ''' <summary>True when a top-level window with this title text is on the display.</summary>
    Public Function WindowShown(ByVal titlePart As String) As Boolean
        Dim info As New Diagnostics.ProcessStartInfo("xwininfo", "-root -tree")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text.Contains(titlePart)
        End Using
    End Function

    ''' <summary>A value as another process wrote it into the registry files of a hive.</summary>
    Public Function ReadRegistryFile(ByVal hiveFolder As String, ByVal key As String, ByVal name As String) As String
        Dim file As String = IO.Path.Combine(hiveFolder, key.Replace("\", "/").ToLowerInvariant(), "values.xml")
        If Not IO.File.Exists(file) Then Return Nothing
        Dim value As XElement = XDocument.Load(file).Root.Elements("value").FirstOrDefault(Function(v) CStr(v.Attribute("name")) = name)
        Return If(value Is Nothing, Nothing, value.Value)
    End Function

    Public ReadOnly Property LocalMachineFolder As String
        Get
            Return IO.Path.Combine(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), "LocalMachine")
        End Get
    End Property
End Module
