Imports System.ComponentModel

' Backup, restore, Open Folder and the event report's Save.
Public Class BackupTests
    <Fact>
    Public Sub BackupThenRestoreBringsBackADeletedFile()
        Dim profile As String = MakeFolder(Path.Combine(NewFolder(), "player1"), "config.cfg", "stats.txt")
        Dim zip As String = Path.Combine(NewFolder(), "player1 backup.zip")
        ' xBox (save) and yBox (open) are private WithEvents members of the disque module, read by
        ' reflection. Raising their protected OnFileOk runs the backup and restore handlers
        ' without ever showing a dialog. Both handlers take the profile folder from Tag and the
        ' archive path from FileName.
        Dim xBox As SaveFileDialog = ModuleMember(GetType(disque), "xBox")
        Dim yBox As OpenFileDialog = ModuleMember(GetType(disque), "yBox")

        xBox.Tag = profile
        xBox.FileName = zip
        ' The backup may open a confirmation, and AnswerMessageBoxes clicks its OK or Yes button
        ' so that the call returns. The restore below is wrapped the same way.
        AnswerMessageBoxes(Sub() Raise(xBox, "OnFileOk", New CancelEventArgs))
        Assert.True(File.Exists(zip))

        File.Delete(Path.Combine(profile, "stats.txt"))
        yBox.Tag = profile
        yBox.FileName = zip
        AnswerMessageBoxes(Sub() Raise(yBox, "OnFileOk", New CancelEventArgs))
        Assert.Equal("content of stats.txt", File.ReadAllText(Path.Combine(profile, "stats.txt")))

        ' This file name opens the event report instead of making a backup.
        Forms.frmEventReport.Visible = False
        ' The file name alone takes the handler down the report path. No message box is expected,
        ' so Raise is called without AnswerMessageBoxes.
        xBox.FileName = Path.Combine(NewFolder(), "ouvrir le journal")
        Raise(xBox, "OnFileOk", New CancelEventArgs)
        Assert.True(Forms.frmEventReport.Visible)
        Forms.frmEventReport.Visible = False
        ' No archive is written under that name.
        Assert.False(File.Exists(xBox.FileName))
    End Sub

    <Fact>
    Public Sub TheReportIsSavedToTheChosenFileAndCleared()
        ' Per the assert below, saving writes each report line with a "=>" prefix. The Clear
        ' button then empties the rich text box.
        Dim report As frmEventReport = Forms.frmEventReport
        report.Add("a line to keep")
        report.SFD.FileName = Path.Combine(NewFolder(), "report.txt")
        Raise(report.SFD, "OnFileOk", New CancelEventArgs)
        Assert.Contains("=>a line to keep", File.ReadAllText(report.SFD.FileName))
        Raise(report.BtClear, "OnClick", EventArgs.Empty)
        Assert.Equal("", report.RTFReport.Text)
    End Sub

    <Fact>
    Public Sub OpenFolderStartsExplorerOnTheResolvedFolder()
        ' Recorder writes a script named explorer.exe into bin, and bin is put first on PATH. The
        ' script logs its working folder and arguments, so the log shows the folder that
        ' OpenFolder resolved from its token.
        Dim bin As String = NewFolder()
        Dim explorer As String = Recorder(bin, "explorer.exe")
        Dim path0 As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path0)
        Try
            disque.OpenFolder("{LocalApplicationData}/Activision")
        Finally
            ' PATH is restored in Finally, so later tests run the real programs even if OpenFolder
            ' throws.
            Environment.SetEnvironmentVariable("PATH", path0)
        End Try
        Dim local As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Each log line is "pwd args" plus a newline. Ending with a space and the resolved path
        ' shows that the path was the last argument.
        Assert.EndsWith(" " & local & "/Activision" & vbLf, WaitForFile(explorer & ".log"))
    End Sub
End Class
