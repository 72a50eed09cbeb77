Imports System.Net.Sockets

' Issue 7: DortaNex's version check and the mk updater (jobs 14 and 15).
Public Class UpdateTests
    ''' <summary>Runs a copy of mk.exe in folder and returns what it printed.</summary>
    Private Function RunMk(ByVal folder As String, ByVal args As String, Optional ByVal proxy As String = Nothing) As String
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mk.exe"), Path.Combine(folder, "mk.exe"))
        Dim p As New ProcessStartInfo("mono", "mk.exe " & args)
        p.WorkingDirectory = folder
        p.UseShellExecute = False
        p.RedirectStandardOutput = True
        ' Without a display mk's MsgBox on its error path throws instead of waiting.
        p.EnvironmentVariables.Remove("DISPLAY")
        If proxy IsNot Nothing Then p.EnvironmentVariables("http_proxy") = proxy
        Using mk As Process = Process.Start(p)
            Dim output As String = mk.StandardOutput.ReadToEnd()
            mk.WaitForExit()
            Return output
        End Using
    End Function

    <Fact>
    Public Sub MkReplacesTheFilesBesideItAndStartsDortaNex()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "changelog.txt"), "old")
        Dim dortanex As String = Recorder(folder, "DortaNex.exe")
        Dim output As String = RunMk(folder, "0.9.0")
        Assert.Contains("Installed  changelog.txt", output)
        Assert.Contains("Running the software", output)
        Assert.NotEqual("old", File.ReadAllText(Path.Combine(folder, "changelog.txt")))
        Assert.Empty(Directory.GetFiles(folder, "*.bak"))
        Assert.Equal(folder & " " & vbLf, WaitForFile(dortanex & ".log"))
    End Sub

    <Fact>
    Public Sub MkReportsBadInputAndRefusesANameOutsideItsFolder()
        Assert.Contains("Try later", RunMk(NewFolder(), ""))

        ' An update server that lists a file outside mk's folder.
        Dim server As New TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim answer As New Threading.Thread(Sub()
                                               Using c As TcpClient = server.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                                                   Dim request(4095) As Byte
                                                   s.Read(request, 0, request.Length)
                                                   Dim body As String = "OK" & vbLf & "http://www.updates.example/release/x.txt;../outside.txt"
                                                   Dim reply As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                                                   s.Write(reply, 0, reply.Length)
                                               End Using
                                           End Sub)
        answer.Start()
        Dim folder As String = NewFolder()
        Dim output As String = RunMk(folder, "0.9.0", "http://127.0.0.1:" & CType(server.LocalEndpoint, Net.IPEndPoint).Port & "/")
        server.Stop()
        Assert.Contains("Invalid file name ../outside.txt", output)
        Assert.Contains("Try later", output)
        Assert.False(File.Exists(Path.Combine(folder, "..", "outside.txt")))
    End Sub

    <Fact>
    Public Sub UpdateAsksNothingWhenTheVersionIsTheLatest()
        Assert.False(mySite.Update())
    End Sub
End Class
