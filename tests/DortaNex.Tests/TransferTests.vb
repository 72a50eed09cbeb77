Imports ICSharpCode.SharpZipLib.Zip
Imports System.Text.RegularExpressions

' Install, uninstall and upload, and the zipping they rest on.
Public Class TransferTests
    ''' <summary>
    ''' Downloads finds the count recorded as "id": n in StubRecords' JSON. It gives 0 when the
    ''' state file is missing or has no entry for the id.
    ''' </summary>
    Private Function Downloads(ByVal idMods As Integer) As Integer
        Dim m As Match = Regex.Match(StubRecords(), """" & idMods & """: (\d+)")
        Return If(m.Success, CInt(m.Groups(1).Value), 0)
    End Function

    <Fact>
    Public Sub QueuedInstallsRunOneAfterTheOtherThenUninstallDeletesTheMod()
        ' Only my_map is left locally, so the zombie_island and sniper_range folders checked later
        ' can only come from the two downloads.
        Dim mods As String = Path.Combine(GameFolder(), "mods")
        If Directory.Exists(mods) Then Directory.Delete(mods, True)
        MakeFolder(Path.Combine(mods, "my_map"), "mod.arena")
        ' The count is read first because the recorded state persists in StubState from one run to
        ' the next, so only the increase is compared.
        Dim before As Integer = Downloads(11)
        ' As on screen, the transfer's events come back on the window's thread.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim f As frmInt = MainWindow()
        ' IniLstMods fills the portal list, and the Find for mod11 needs that list.
        frm.IniLstMods()
        f.TV.SelectedNode = f.TV.Nodes.Find("mod11", True)(0)
        ' TSQueue gets one item per queued transfer and loses it when that transfer ends. The loop
        ' below waits for the queue to empty.
        frm.QueueAdd("DOWNLOAD", "mod11")
        frm.QueueAdd("DOWNLOAD", "mod12")
        Assert.Equal(2, f.TSQueue.DropDownItems.Count)
        ' A local mod uninstalled while the queue runs is gone from the tree when a transfer ends.
        f.TV.SelectedNode = f.TV.Nodes("obj1").Nodes("my_map")
        f.UninstallToolStripMenuItem.PerformClick()
        Assert.Empty(f.TV.Nodes.Find("my_map", True))
        ' The 60-second limit bounds the wait. The count is asserted afterwards, so a timeout
        ' fails the test instead of hanging. Application.DoEvents is what delivers the transfer
        ' events posted to this thread.
        Dim limit As Date = Now.AddSeconds(60)
        Do While f.TSQueue.DropDownItems.Count > 0 And Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.Equal(0, f.TSQueue.DropDownItems.Count)
        Assert.True(File.Exists(Path.Combine(mods, "zombie_island", "mod.arena")))
        Assert.True(File.Exists(Path.Combine(mods, "sniper_range", "mod.arena")))
        ' mod11's download count rises by exactly one. Both nodes then show icon 2 and the
        ' progress bar ends at 100.
        Assert.Equal(before + 1, Downloads(11))
        Assert.Equal(2, f.TV.Nodes("obj1").Nodes("mod11").ImageIndex)
        Assert.Equal(2, f.TV.Nodes("obj1").Nodes("mod12").ImageIndex)
        Assert.Equal(100, f.TSPB.Value)

        f.TV.SelectedNode = f.TV.Nodes("obj1").Nodes("mod11")
        ' Uninstalling a portal mod deletes its folder at once and sets its node back to icon 1.
        f.UninstallToolStripMenuItem.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(mods, "zombie_island")))
        Assert.Equal(1, f.TV.Nodes("obj1").Nodes("mod11").ImageIndex)
    End Sub

    <Fact>
    Public Sub UploadSendsTheZippedFolderAndRegistersIt()
        Dim folder As String = MakeFolder(Path.Combine(GameFolder(), "mods", "my_upload"), "mod.arena", "readme.txt")
        ' Complet may be raised off the test thread, since no synchronization context is set here.
        ' A ManualResetEvent with a 30-second WaitOne carries the signal across threads.
        Dim done As New Threading.ManualResetEvent(False)
        Dim x As New TransfertProtocole
        AddHandler x.Complet, Sub(s, e) done.Set()
        x.UploadMods(folder, "1")
        Assert.True(done.WaitOne(30000))

        ' RightToLeft takes the last matching record, the one this run added, because records
        ' build up across runs. Group 2 is the archive name under the validation folder.
        Dim m As Match = Regex.Match(StubRecords(), """modsname"": ""my_upload"",\s*""cat"": ""1"",\s*""filesize"": ""([^""]+)"",\s*""filepath"": ""ftp://localhost/validation/([^""]+)""", RegexOptions.RightToLeft)
        Assert.True(m.Success)
        Dim zip As String = Path.Combine(StubState, "ftp", "validation", m.Groups(2).Value)
        ' filesize is megabytes to two decimals. For example, 2,621,440 bytes / 1024 / 1024 = 2.5,
        ' which formats as "2.50".
        Assert.Equal(Format(FileLen(zip) / 1024 / 1024, "#0.00"), m.Groups(1).Value)
        Using z As New ZipFile(zip)
            ' The entries sit under the folder's own name as top level.
            Assert.NotNull(z.GetEntry("my_upload/readme.txt"))
        End Using
        ' The temporary archive in the temp folder's "dortanex" subfolder is deleted once the
        ' upload ends.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "dortanex", m.Groups(2).Value)))
    End Sub

    <Fact>
    Public Sub AFailedUploadIsNeitherRegisteredNorLeftBehind()
        Dim folder As String = MakeFolder(Path.Combine(NewFolder(), "my_upload"), "mod.arena")
        ' The portal hands out an FTP folder on a host that can't be reached.
        Dim requests As New List(Of String)
        Dim proxy0 As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' FakeServer answers the program's HTTP requests through the default proxy. Its first
        ' reply gives the archive name (upload_failed, as the last assert shows) and an FTP folder
        ' that cannot be reached. The two "OK" replies are there to answer any further requests.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy(FakeServer(requests, "upload_failed;ftp://ftp.unreachable.example/", "OK", "OK"))
        ' With this context Complet comes back on this thread, so the plain Boolean done is set
        ' while DoEvents pumps.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim done As Boolean = False
        Dim x As New TransfertProtocole
        AddHandler x.Complet, Sub(s, e) done = True
        Try
            ' AnswerMessageBoxes dismisses any message box the failure opens, so the wait can
            ' finish.
            AnswerMessageBoxes(Sub()
                                   x.UploadMods(folder, "1")
                                   Dim limit As Date = Now.AddSeconds(30)
                                   Do Until done Or Now > limit
                                       Application.DoEvents()
                                       Threading.Thread.Sleep(20)
                                   Loop
                               End Sub)
        Finally
            Net.WebRequest.DefaultWebProxy = proxy0
        End Try
        Assert.True(done)
        ' Only the first request arrived, so nothing was registered after the FTP failure.
        Assert.Equal(1, requests.Count)
        ' The temporary archive is removed on failure as well.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "dortanex", "upload_failed.zip")))
    End Sub

    <Fact>
    Public Sub ZipKeepsTheFolderAsTopLevelAndUnzipBringsItBack()
        Dim folder As String = MakeFolder(Path.Combine(NewFolder(), "profile"), "a.cfg")
        MakeFolder(Path.Combine(folder, "sub"), "b.cfg")
        Dim x As New zipping
        ' Zip takes only a file name and writes into the temp folder's "dortanex" subfolder, as
        ' the Unzip path shows. The source folder's name becomes the top level, and subfolders are
        ' kept.
        x.Zip("profile-test.zip", folder)
        Dim dest As String = NewFolder()
        x.Unzip(Path.Combine(Path.GetTempPath(), "dortanex", "profile-test.zip"), dest)
        Assert.True(File.Exists(Path.Combine(dest, "profile", "a.cfg")))
        Assert.True(File.Exists(Path.Combine(dest, "profile", "sub", "b.cfg")))
    End Sub

    <Fact>
    Public Sub UnzipWritesNoEntryOutsideItsFolderAndReportsADamagedArchive()
        Dim parent As String = NewFolder()
        Dim zip As String = Path.Combine(parent, "evil.zip")
        Using z As New ZipOutputStream(File.Create(zip))
            ' "../outside.txt" would land in parent, one level above dest. Unzip skips that entry,
            ' still extracts the other one, and returns True.
            For Each name As String In {"../outside.txt", "mod/inside.txt"}
                z.PutNextEntry(New ZipEntry(name))
                z.Write({65, 66}, 0, 2)
            Next
        End Using
        Dim dest As String = Path.Combine(parent, "dest")
        Assert.True(New zipping().Unzip(zip, dest))
        Assert.True(File.Exists(Path.Combine(dest, "mod", "inside.txt")))
        Assert.False(File.Exists(Path.Combine(parent, "outside.txt")))

        ' An archive cut short in its second entry's header.
        Dim second As Long
        Using z As New ZipFile(zip)
            ' Offset is where the second entry's local header starts. Keeping 10 bytes past it
            ' leaves that header cut short.
            second = z.GetEntry("mod/inside.txt").Offset
        End Using
        Dim cut As String = Path.Combine(parent, "cut.zip")
        File.WriteAllBytes(cut, File.ReadAllBytes(zip).Take(CInt(second) + 10).ToArray())
        ' A damaged archive makes Unzip return False instead of throwing.
        Assert.False(New zipping().Unzip(cut, Path.Combine(parent, "cut")))
    End Sub
End Class
