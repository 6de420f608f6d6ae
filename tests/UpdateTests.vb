Imports System.Net
Imports System.Reflection

''' <summary>
''' The update check at start against a server on 127.0.0.1 that serves applications/version.txt,
''' with the UpdateServer setting pointed at it. Here the program's version is the test runner's
''' (Application.ProductVersion), so the served versions are made from it.
''' </summary>
<TestFixture, Apartment(System.Threading.ApartmentState.STA)>
Public Class UpdateTests
    Private srv As HttpListener
    Private strServed As String
    Private strDefaultServer As String

    <SetUp>
    Public Sub StartServer()
        Dim tcp As New Sockets.TcpListener(IPAddress.Loopback, 0)
        tcp.Start()
        Dim strUrl As String = "http://127.0.0.1:" & CType(tcp.LocalEndpoint, IPEndPoint).Port & "/applications/"
        tcp.Stop()
        srv = New HttpListener
        srv.Prefixes.Add(strUrl)
        srv.Start()
        srv.BeginGetContext(AddressOf Serve, Nothing)
        strDefaultServer = Settings.UpdateServer
        Settings("UpdateServer") = strUrl
    End Sub

    <TearDown>
    Public Sub StopServer()
        Settings("UpdateServer") = strDefaultServer
        srv.Close()
        CloseMainWindow()
    End Sub

    Private Sub Serve(ar As IAsyncResult)
        Try
            Dim ctx As HttpListenerContext = srv.EndGetContext(ar)
            srv.BeginGetContext(AddressOf Serve, Nothing)
            ' The server has only version.txt: any other file, such as the new exe, is not found.
            If ctx.Request.Url.AbsolutePath.EndsWith("/version.txt") Then
                Dim b As Byte() = Text.Encoding.ASCII.GetBytes(strServed)
                ctx.Response.OutputStream.Write(b, 0, b.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Catch ex As Exception
            ' The listener was closed.
        End Try
    End Sub

    Private Function IsVersionUpToDate(strVersion As String) As Boolean
        strServed = strVersion
        Using frm As New frmMain
            Return CBool(GetType(frmMain).GetMethod("IsVersionUpToDate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing))
        End Using
    End Function

    ''' <summary>Starts the main window; once frmUpdate shows, act gets it. Returns frmUpdate's text then, or Nothing.</summary>
    Private Shared Function StartWithUpdate(act As Action(Of frmUpdate)) As String
        Dim strStatus As String = Nothing
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim frmU As frmUpdate = Application.OpenForms.OfType(Of frmUpdate).FirstOrDefault(Function(f) f.Visible)
                                 If frmU IsNot Nothing AndAlso strStatus Is Nothing Then
                                     strStatus = frmU.lblStatus.Text
                                     act(frmU)
                                 End If
                             End Sub
        tmr.Start()
        Try
            StartMainWindow()
        Finally
            tmr.Dispose()
        End Try
        Return strStatus
    End Function

    ''' <summary>A higher version whose first part has one digit more, e.g. "10.0.0" for "3.16.3".</summary>
    Private Shared Function HigherVersion() As String
        Dim arr As String() = Application.ProductVersion.Split("."c)
        Return "1" & New String("0"c, CLng(Val(arr(0))).ToString.Length) & String.Concat(Enumerable.Repeat(".0", arr.Length - 1))
    End Function

    <Test>
    Public Sub VersionPartsCompareAsNumbers()
        Dim arr As String() = Application.ProductVersion.Split("."c)
        Assume.That(Val(arr(0)) > 0)
        Assert.IsFalse(IsVersionUpToDate(HigherVersion()), "10 is after 9")
        Assert.IsTrue(IsVersionUpToDate(Application.ProductVersion), "the same version")
        Assert.IsTrue(IsVersionUpToDate((Val(arr(0)) - 1) & String.Concat(Enumerable.Repeat(".9999", arr.Length - 1))), "a lower version")
    End Sub

    ''' <summary>
    ''' Yes would rename the running exe, here the test runner, so the test shows OK as the finished
    ''' download does and clicks it.
    ''' </summary>
    <Test>
    Public Sub HigherVersionIsOfferedAndOkClosesTheProgram()
        strServed = HigherVersion()
        Dim frm As frmMain = Global.Genealogen.My.MyProject.Forms.frmMain
        StringAssert.Contains("ny version", StartWithUpdate(Sub(frmU)
                                                                frmU.btnOK.Visible = True
                                                                frmU.btnOK.PerformClick()
                                                            End Sub))
        Assert.IsTrue(frm.bolShutdown)
        Assert.IsTrue(frm.IsDisposed, "the main window is closed")
    End Sub

    ''' <summary>
    ''' Yes renames the running exe, here the test runner, so this case runs again in a copy of the
    ''' runner in a temporary folder; there Yes backs up the copy and the download of the new exe
    ''' fails, as the server lacks it. The program must still be there to start afterwards.
    ''' </summary>
    <Test>
    Public Sub FailedDownloadPutsTheProgramBack()
        Dim strCopy As String = Environment.GetEnvironmentVariable("GENEALOGEN_RUNNER_COPY")
        If strCopy Is Nothing Then
            strCopy = Path.Combine(Path.GetTempPath(), "runner_" & Guid.NewGuid().ToString("N"))
            FileIO.FileSystem.CopyDirectory(Path.GetDirectoryName(Application.ExecutablePath), strCopy)
            Try
                Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" --noresult --inprocess --workers=1 --where ""test == {2}.FailedDownloadPutsTheProgramBack""",
                    Path.Combine(strCopy, Path.GetFileName(Application.ExecutablePath)), GetType(UpdateTests).Assembly.Location, GetType(UpdateTests).FullName)) With {
                    .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = strCopy}
                psi.EnvironmentVariables("GENEALOGEN_RUNNER_COPY") = strCopy
                Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
                    Dim strOutput As String = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    Assert.AreEqual(0, p.ExitCode, strOutput)
                    StringAssert.Contains("Passed: 1,", strOutput)
                End Using
            Finally
                Directory.Delete(strCopy, True)
            End Try
            Exit Sub
        End If

        strServed = HigherVersion()
        Dim strStatus As String = Nothing
        StartWithUpdate(Sub(frmU)
                            frmU.btnYes.PerformClick()
                            strStatus = frmU.lblStatus.Text
                            frmU.btnNo.PerformClick()
                        End Sub)
        StringAssert.Contains("404", strStatus)
        Assert.IsTrue(File.Exists(Application.ExecutablePath), "the program is back in place")
        Assert.IsFalse(File.Exists(Application.ExecutablePath & ".old"))
    End Sub

    <Test>
    Public Sub NoLeavesTheMainWindowUsable()
        strServed = HigherVersion()
        Dim frm As frmMain = Global.Genealogen.My.MyProject.Forms.frmMain
        StringAssert.Contains("ny version", StartWithUpdate(Sub(frmU) frmU.btnNo.PerformClick()))
        Assert.IsTrue(frm.Visible And frm.Enabled)
    End Sub
End Class
