Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The update check of the start (IsUpToDate) against the update site's stand-in in
''' stubs/UpdateSite, which the program's requests reach through http_proxy.
''' </summary>
Public Class UpdateCheckTests

    <Theory>
    <InlineData("0.68a", "Y")>
    <InlineData("0.55", "A")>
    <InlineData("9.99", "N")>
    Public Sub IsUpToDate_ComparesTheSiteVersion(version As String, expected As String)
        Dim site As String = Path.Combine(Path.GetTempPath(), "rxg-site-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(site)
        File.WriteAllText(Path.Combine(site, "mvg_ver.txt"), version)
        File.WriteAllText(Path.Combine(site, "rmxg.txt"), version & vbCrLf & "notes" & vbCrLf)
        Dim standIn As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateSite.exe") & """ 0 """ & site & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Dim address As String = standIn.StandardOutput.ReadLine().Split(" "c)(3)
            Assert.Equal(expected, IsUpToDateThrough(address))
            Assert.Equal(version, serverVersion)
        Finally
            standIn.Kill()
            standIn.WaitForExit()
            Directory.Delete(site, True)
        End Try
    End Sub

    <Fact>
    Public Sub IsUpToDate_NothingAnswers_GivesU()
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        Dim port As Integer = CType(closed.LocalEndpoint, IPEndPoint).Port
        closed.Stop()
        Assert.Equal("U", IsUpToDateThrough("http://127.0.0.1:" & port))
    End Sub

    ''' <summary>
    ''' IsUpToDate with http_proxy set to the given address; Mono's GetSystemWebProxy reads it on
    ''' each call. The variable is put back afterwards.
    ''' </summary>
    Private Function IsUpToDateThrough(proxy As String) As String
        Dim saved As String = Environment.GetEnvironmentVariable("http_proxy")
        Environment.SetEnvironmentVariable("http_proxy", proxy)
        Try
            Return IsUpToDate()
        Finally
            Environment.SetEnvironmentVariable("http_proxy", saved)
        End Try
    End Function
End Class
