' DortaNex's version check and the mk updater.
Public Class UpdateTests
    ''' <summary>Runs a copy of mk.exe in folder and returns what it printed.</summary>
    Private Function RunMk(ByVal folder As String, ByVal args As String, Optional ByVal proxy As String = Nothing) As String
        ' mk replaces the files beside itself and starts DortaNex.exe from its own folder, so each
        ' run uses a private copy.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mk.exe"), Path.Combine(folder, "mk.exe"))
        Dim p As New ProcessStartInfo("mono", "mk.exe " & args)
        p.WorkingDirectory = folder
        p.UseShellExecute = False
        p.RedirectStandardOutput = True
        ' Without a display mk's MsgBox on its error path throws instead of waiting.
        p.EnvironmentVariables.Remove("DISPLAY")
        ' http_proxy sends mk's HTTP requests to a FakeServer.
        If proxy IsNot Nothing Then p.EnvironmentVariables("http_proxy") = proxy
        Using mk As Process = Process.Start(p)
            ' Output is read to the end before WaitForExit, so a full output pipe cannot keep mk
            ' from exiting.
            Dim output As String = mk.StandardOutput.ReadToEnd()
            mk.WaitForExit()
            Return output
        End Using
    End Function

    <Fact>
    Public Sub MkReplacesTheFilesBesideItAndStartsDortaNex()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "changelog.txt"), "old")
        ' The recorder named DortaNex.exe logs that mk starts it in its folder with no arguments:
        ' the folder, then a space and a newline.
        Dim dortanex As String = Recorder(folder, "DortaNex.exe")
        Dim output As String = RunMk(folder, "0.9.0")
        Assert.Contains("Installed  changelog.txt", output)
        Assert.Contains("Running the software", output)
        Assert.NotEqual("old", File.ReadAllText(Path.Combine(folder, "changelog.txt")))
        ' Replaced files leave no .bak copies behind.
        Assert.Empty(Directory.GetFiles(folder, "*.bak"))
        Assert.Equal(folder & " " & vbLf, WaitForFile(dortanex & ".log"))
    End Sub

    <Fact>
    Public Sub MkReportsBadInputAndRefusesANameOutsideItsFolder()
        ' An empty argument ends with "Try later".
        Assert.Contains("Try later", RunMk(NewFolder(), ""))

        ' An update server that lists a file outside mk's folder.
        Dim proxy As String = FakeServer(New List(Of String), "OK" & vbLf & "http://www.updates.example/release/x.txt;../outside.txt")
        Dim folder As String = NewFolder()
        Dim output As String = RunMk(folder, "0.9.0", proxy)
        Assert.Contains("Invalid file name ../outside.txt", output)
        Assert.Contains("Try later", output)
        Assert.False(File.Exists(Path.Combine(folder, "..", "outside.txt")))
    End Sub

    <Fact>
    Public Sub MkReplacesAFileInASubfolder()
        Dim folder As String = NewFolder()
        MakeFolder(Path.Combine(folder, "maps"), "zi.arena")
        ' The second body is served as the downloaded file. A relative name inside a subfolder is
        ' accepted and replaces that file.
        Dim proxy As String = FakeServer(New List(Of String), "OK" & vbLf & "http://www.updates.example/release/zi.arena;maps/zi.arena", "new map")
        Assert.Contains("Installed  maps/zi.arena", RunMk(folder, "0.9.0", proxy))
        Assert.Equal("new map", File.ReadAllText(Path.Combine(folder, "maps", "zi.arena")))
    End Sub

    <Fact>
    Public Sub UpdateAsksNothingWhenTheVersionIsTheLatest()
        ' Update returns False when the installed version is the latest.
        Assert.False(mySite.Update())
    End Sub
End Class
