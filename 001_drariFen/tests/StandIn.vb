''' <summary>The Central Services stand-in of stubs/, run on a free port with a copy of its data.</summary>
Public NotInheritable Class StandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly DataFile As String
    Private ReadOnly mProcess As Diagnostics.Process

    ''' <summary>Serves http on Port; with secure, https only, with a certificate this user trusts.</summary>
    Public Sub New(Optional ByVal secure As Boolean = False)
        ' The GUID-named copy in the temp folder lets each instance change its own data while
        ' pbx-data.xml stays as it was for later tests.
        DataFile = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        IO.File.Copy(IO.Path.Combine(ProgramFolder, "pbx-data.xml"), DataFile)
        Port = FreePort()
        If secure Then
            ' The script receives the port and must exit with 0 before the server starts.
            ' Otherwise the constructor throws.
            Using script As Diagnostics.Process = Diagnostics.Process.Start("bash", """" & IO.Path.Combine(ProgramFolder, "https-certificate.sh") & """ " & Port)
                script.WaitForExit()
                If script.ExitCode <> 0 Then Throw New InvalidOperationException("no https certificate for the stand-in")
            End Using
        End If
        ' The unused protocol gets port 0 and the chosen port goes to the other one. For example,
        ' secure with port 5000 gives " --http 0 --https 5000".
        Dim ports As String = If(secure, " --http 0 --https ", " --https 0 --http ") & Port
        Dim info As New Diagnostics.ProcessStartInfo("mono", """" & IO.Path.Combine(ProgramFolder, "CentralServicesStandIn.exe") & """ --data """ & DataFile & """" & ports)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        mProcess = Diagnostics.Process.Start(info)
        ' The constructor blocks until the first output line arrives. Nothing or a line without
        ' "ready" means the server did not start, and the constructor throws.
        Dim line As String = mProcess.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("ready") Then Throw New InvalidOperationException("the stand-in did not start: " & line)
    End Sub

    ''' <summary>
    ''' Binding loopback port 0 lets the system pick a free port, which is read and then released
    ''' again.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim found As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Return found
    End Function

    ''' <summary>
    ''' The file is read again on every access, so the server's latest writes are seen.
    ''' </summary>
    Public ReadOnly Property Data As String
        Get
            Return IO.File.ReadAllText(DataFile)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The process is killed only if still running. Waiting for it to exit before the delete
        ' ensures it no longer holds the file.
        If Not mProcess.HasExited Then mProcess.Kill()
        mProcess.WaitForExit()
        IO.File.Delete(DataFile)
    End Sub
End Class
