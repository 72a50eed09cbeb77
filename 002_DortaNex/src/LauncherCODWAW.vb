' Builds and runs a command line that starts the game with a mod or user map. Ini fills the two
' executable paths from registry values, trims the given path down to the mod folder, and reads
' map names from a mod.arena file in that folder. Once Ini has set Initialized, every radio
' button, the skip checkbox and the map list rebuild the arguments and pick the executable through
' StringWriter. OK starts that executable with the arguments and closes the dialog; errors only go
' to DebugSend.
Imports System.IO

Public Class LauncherCODWAW
    ''' <summary>
    ''' Guards the change handlers so that nothing rebuilds the command before Ini has filled the
    ''' paths.
    ''' </summary>
    Dim Initialized As Boolean = False

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Debug As DebugSend

        Try
            Dim Launch As New Process()
            frmEventReport.Add("Lanceur COD WAW : Lancement" & txtCmd.Text)
            Launch.StartInfo.FileName = txtExec.Text
            ' The working directory is the executable's folder. A path without a separator throws
            ' here, and the launch is skipped.
            Launch.StartInfo.WorkingDirectory = txtExec.Text.Substring(0, txtExec.Text.LastIndexOf(IO.Path.DirectorySeparatorChar))
            Launch.StartInfo.Arguments = txtCmd.Text
            Launch.Start()
        Catch ex As Exception
            Debug = New DebugSend
            Debug.addErreur("OK_Button_Click", ex)
        End Try
        ' OK is returned even when the launch failed, because the catch only logs the error.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        frmEventReport.Add("Lanceur COD WAW : Fermeture")
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Launcher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Function Ini(ByVal Name As String, ByVal Path As String) As Boolean
        frmEventReport.Add("Lanceur COD WAW : Initialisation")
        lstBox.Items.Clear()
        txtMods.Text = Name
        ' Both values come from the same registry key, passed to disque.getDirectory in the form
        ' [key;value].
        txtExecSP.Text = disque.getDirectory("[" & "HKEY_LOCAL_MACHINE\SOFTWARE\Activision\Call of Duty WAW" & ";" & "EXEStringS" & "]")
        txtExecMP.Text = disque.getDirectory("[" & "HKEY_LOCAL_MACHINE\SOFTWARE\Activision\Call of Duty WAW" & ";" & "EXEStringM" & "]")
        ' mod.arena is looked for inside the folder that disque.getDirectory returns for Path.
        txtFileMap.Text = disque.getDirectory(Path) & IO.Path.DirectorySeparatorChar & "mod.arena"
        txtModRep.Text = disque.getDirectory(Path)
        Initialized = True

        ' Keeps the path from the first "mods" or "usermaps" onward, so C:\Game\mods\mymod becomes
        ' mods\mymod for fs_game; "mods" is tested first.
        If txtModRep.Text.Contains("mods") Then
            txtModRep.Text = txtModRep.Text.Substring(txtModRep.Text.IndexOf("mods"), txtModRep.Text.Length - txtModRep.Text.IndexOf("mods"))
        ElseIf txtModRep.Text.Contains("usermaps") Then
            txtModRep.Text = txtModRep.Text.Substring(txtModRep.Text.IndexOf("usermaps"), txtModRep.Text.Length - txtModRep.Text.IndexOf("usermaps"))
        End If

        If disque.isOnDisk(txtFileMap.Text) = True Then
            ReadFile()
            ' Initialized is already True here, so selecting the last map raises
            ' SelectedIndexChanged and builds the first command line; with no maps, txtCmd stays
            ' as it was.
            If Me.lstBox.Items.Count > 0 Then
                Me.lstBox.SelectedItem = Me.lstBox.Items.Item(lstBox.Items.Count - 1)
            End If
        End If

        Return True
    End Function

    Private Function ReadFile() As Boolean
        Try
            Using sr As StreamReader = New StreamReader(txtFileMap.Text)
                Dim line As String
                Dim c As Char = ControlChars.Quote
                Dim Mapscript As String
                ' Read and display the lines from the file until the end 
                ' of the file is reached. 
                Do
                    line = sr.ReadLine()
                    ' Any line containing "map", in any letter case, is taken as a map entry.
                    If Microsoft.VisualBasic.LCase(line).Contains("map") Then
                        ' Takes the text between the first and last double quote, so map "mp_a"
                        ' gives mp_a; an entry named MAK, in any case, is skipped.
                        Mapscript = line.Substring(line.IndexOf(c) + 1, line.LastIndexOf(c) - line.IndexOf(c) - 1)
                        If Not Mapscript.ToUpper = "MAK" Then
                            Me.lstBox.Items.Add(Mapscript)
                        End If
                    End If
                    Console.WriteLine(line)
                Loop Until line Is Nothing
            End Using
        Catch e As Exception
            'Debug : erreur
            Dim Debug As New DebugSend
            Debug.addErreur("ReadFile", e)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Unchecking the old button also raises its own CheckedChanged, so a switch rebuilds the
    ''' command twice with the same result.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If Initialized = True Then
            StringWriter()
        End If
    End Sub

    Private Function StringWriter() As Boolean
        ' With mods\mymod, map mp_a selected, RadioButton1 and skip checked, this gives "+set
        ' fs_game mods\mymod +set map mp_a +map mp_a +set com_introplayed 1".
        Dim s As String = "+set fs_game " & txtModRep.Text
        If Me.lstBox.Items.Count <> 0 Then
            s = s & " +set map " & lstBox.SelectedItem.ToString
        End If
        ' RadioButton1 and RadioButton2 both use txtExecSP, and RadioButton3 uses txtExecMP; if
        ' none is checked, txtExec keeps its earlier value.
        If RadioButton1.Checked = True Then
            txtExec.Text = txtExecSP.Text
            If Me.lstBox.Items.Count <> 0 Then
                s = s & " +map " & lstBox.SelectedItem.ToString
            End If
        End If
        If RadioButton2.Checked = True Then
            txtExec.Text = txtExecSP.Text
        End If
        If RadioButton3.Checked = True Then
            txtExec.Text = txtExecMP.Text
        End If

        If chkSkip.Checked Then
            s = s & " +set com_introplayed 1"
        End If

        ' OK launches with this text, so hand edits to txtCmd last only until the next change
        ' event overwrites them.
        txtCmd.Text = s

        Return True
    End Function

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If Initialized = True Then
            StringWriter()
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If Initialized = True Then
            StringWriter()
        End If
    End Sub

    Private Sub chkSkip_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkip.CheckedChanged
        If Initialized = True Then
            StringWriter()
        End If
    End Sub

    Private Sub lstBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBox.SelectedIndexChanged
        If Initialized = True Then
            StringWriter()
        End If
    End Sub
End Class
