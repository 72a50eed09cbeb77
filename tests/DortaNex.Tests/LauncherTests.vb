Imports Microsoft.Win32

' The COD WAW launcher.
Public Class LauncherTests
    ''' <summary>
    ''' OpenLauncher sets the EXEStringS and EXEStringM values under this key to recorder scripts.
    ''' txtExec then shows which of the two executables the launcher picked.
    ''' </summary>
    Private Const GameKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Activision\Call of Duty WAW"

    ''' <summary>A mod folder holding arena, and a launcher opened on it as the menu does.</summary>
    Private Function OpenLauncher(ByVal arena As String, ByRef game As String) As LauncherCODWAW
        ' Each call gets a new game folder, so the recorder logs of different tests never mix.
        game = NewFolder()
        Registry.SetValue(GameKey, "EXEStringS", Recorder(game, "CoDWaW.exe"))
        Registry.SetValue(GameKey, "EXEStringM", Recorder(game, "CoDWaWmp.exe"))
        Dim folder As String = MakeFolder(Path.Combine(NewFolder(), "mods", "zombie_island"))
        File.WriteAllText(Path.Combine(folder, "mod.arena"), arena)
        Dim x As New LauncherCODWAW
        x.Show()
        ' Ini takes the mod name and its folder, and fills lstBox from the mod.arena file in that
        ' folder.
        x.Ini("zombie_island", folder)
        Return x
    End Function

    <Fact>
    Public Sub IniListsTheMapsAndOkStartsTheGameWithTheCommandLine()
        Dim game As String = Nothing
        ' The expected list leaves out "mak", and the last map found, m2, is selected. Skip intro
        ' starts checked, which adds com_introplayed 1.
        Dim x As LauncherCODWAW = OpenLauncher("{" & vbLf & "map ""m1""" & vbLf & "map ""mak""" & vbLf & "map ""m2""" & vbLf & "}", game)
        Assert.Equal({"m1", "m2"}, x.lstBox.Items.Cast(Of String).ToArray())
        Assert.Equal("m2", x.lstBox.SelectedItem)
        Assert.Equal(Path.Combine(game, "CoDWaW.exe"), x.txtExec.Text)
        Dim cmd As String = "+set fs_game mods/zombie_island +set map m2 +map m2 +set com_introplayed 1"
        Assert.Equal(cmd, x.txtCmd.Text)
        x.OK_Button.PerformClick()
        ' The log line begins with the working folder, so the game starts in its own folder with
        ' exactly txtCmd's text, and OK disposes the launcher.
        Assert.Equal(game & " " & cmd & vbLf, WaitForFile(Path.Combine(game, "CoDWaW.exe.log")))
        Assert.True(x.IsDisposed)
    End Sub

    <Fact>
    Public Sub CoopMultiAndSkipIntroChangeTheExecutableAndCommandLine()
        Dim game As String = Nothing
        Dim x As LauncherCODWAW = OpenLauncher("map ""m1""", game)
        ' RadioButton2 keeps CoDWaW.exe but drops the "+map m1" part.
        x.RadioButton2.Checked = True
        Assert.Equal(Path.Combine(game, "CoDWaW.exe"), x.txtExec.Text)
        Assert.Equal("+set fs_game mods/zombie_island +set map m1 +set com_introplayed 1", x.txtCmd.Text)
        ' RadioButton3 switches to CoDWaWmp.exe and also drops "+map". Unchecking chkSkip removes
        ' com_introplayed.
        x.RadioButton3.Checked = True
        x.chkSkip.Checked = False
        Assert.Equal(Path.Combine(game, "CoDWaWmp.exe"), x.txtExec.Text)
        Assert.Equal("+set fs_game mods/zombie_island +set map m1", x.txtCmd.Text)
        x.Cancel_Button.PerformClick()
        Assert.True(x.IsDisposed)
    End Sub

    <Fact>
    Public Sub AMapLineWithoutQuotesEndsTheReadAndKeepsTheMapsFound()
        ' The read stops at the unquoted line, so m3 is never listed even though it is quoted.
        Dim x As LauncherCODWAW = OpenLauncher("map ""m1""" & vbLf & "map m2" & vbLf & "map ""m3""", Nothing)
        Assert.Equal({"m1"}, x.lstBox.Items.Cast(Of String).ToArray())
        x.Close()
    End Sub
End Class
