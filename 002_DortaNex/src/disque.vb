' Wraps file-system chores for the program: resolving path tokens, listing and merging folder
' trees, deleting files or folders, and zip backup and restore. getDirectory is the shared first
' step. Most public routines pass their path through it, so a "[key;value]" registry token or a
' "{name}" special-folder token is replaced before the disk is touched. Backup and restore are
' split in two. SaveFiles and RestoreFiles only set up and show a module-level dialog and park the
' target folder in its Tag. The FileOk handlers read that Tag back and do the actual zipping.
' Errors are caught locally and reported through DebugSend, and each step is logged to
' frmEventReport.
Imports System.IO

Module disque
#Region "Declaration"

    ''' <summary>
    ''' Shared state between SaveFiles and xBox_FileOk: the folder to back up travels in Tag, the
    ''' archive path in FileName.
    ''' </summary>
    Private WithEvents xBox As New SaveFileDialog
    ''' <summary>
    ''' Shared state between RestoreFiles and yBox_FileOk: Tag holds the folder that the archive
    ''' will overwrite.
    ''' </summary>
    Private WithEvents yBox As New OpenFileDialog

#End Region

#Region "CopyFiles"
    ''' <summary>
    ''' Always returns True. FileOk is raised while ShowDialog is still running, so the backup, if
    ''' confirmed, is finished before this function returns.
    ''' </summary>
    Public Function SaveFiles(ByVal path As String) As Boolean
        frmEventReport.Add("Make a backup of " & path.Split(IO.Path.DirectorySeparatorChar).Last)
        xBox.Tag = path
        xBox.Title = "Make a backup of " & path.Split(IO.Path.DirectorySeparatorChar).Last
        ' The suggested name is the last folder segment plus the current date and time, with "/"
        ' and ":" turned into "-" so the name stays valid on disk.
        xBox.FileName = path.Split(IO.Path.DirectorySeparatorChar).Last & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-") & ".zip"
        xBox.Filter = "*.zip|*.zip"
        xBox.ShowDialog()
        Return True
    End Function
    ''' <summary>
    ''' Always returns True; the restore happens in yBox_FileOk, which runs only if the user
    ''' confirms a file.
    ''' </summary>
    Public Function RestoreFiles(ByVal path As String) As Boolean
        yBox.Tag = path
        frmEventReport.Add("Restore a backup of " & path.Split(IO.Path.DirectorySeparatorChar).Last)
        yBox.Title = "Restore a backup of " & path.Split(IO.Path.DirectorySeparatorChar).Last
        yBox.Filter = "*.zip|*.zip"
        yBox.ShowDialog()
        Return True
    End Function
#End Region

#Region "Check"
    ''' <summary>
    ''' Tokens are resolved first. If resolution fails, getDirectory yields "", for which both
    ''' Exists checks return False.
    ''' </summary>
    Public Function isOnDisk(ByVal specialPath As String) As Boolean
        frmEventReport.Add("IsOnDisk : " & specialPath)
        specialPath = getDirectory(specialPath)
        Return (File.Exists(specialPath)) Or (Directory.Exists(specialPath))
    End Function
#End Region

#Region "Folder"
    Public Function createDirectory(ByVal path As String)
        Directory.CreateDirectory(path)
    End Function
    ''' <summary>
    ''' Always returns True; explorer.exe receives the resolved folder path as its argument.
    ''' </summary>
    Public Function OpenFolder(ByVal Folder As String) As Boolean
        frmEventReport.Add("Open Folder : " & Folder)
        Folder = getDirectory(Folder)
        System.Diagnostics.Process.Start("explorer.exe", Folder)
        Return True
    End Function
    ''' <summary>
    ''' Looks up the first nodes keyed Name1 and Name2 anywhere under AllNodes; Find(...)(0) throws
    ''' if either key is absent. Each child of the first list is matched by Text against the
    ''' children of the second list. A matched child takes the icon, Tag and Name of its match. An
    ''' unmatched child gets icon 4, and a copy of it is appended to the second list. The same
    ''' AllNodes instance is changed in place and returned.
    ''' </summary>
    Public Function TreeNodeCroisement(ByVal AllNodes As TreeNode, ByVal Name1 As String, ByVal Name2 As String) As TreeNode
        frmEventReport.Add("Croisement des Listes : " & Name1 & "=>" & Name2)
        Dim LstInst As TreeNode = AllNodes.Nodes.Find(Name1, True)(0)
        Dim LstDeriv As TreeNode = AllNodes.Nodes.Find(Name2, True)(0)
        For Each NDLstInst As TreeNode In LstInst.Nodes
            Dim isDeriv As Boolean = False
            For Each NDLstDeriv As TreeNode In LstDeriv.Nodes
                If NDLstInst.Text = NDLstDeriv.Text Then
                    isDeriv = True
                    ' Lookup is by the child's current Name across the whole tree. Name is
                    ' reassigned last, so the Find calls on this line and the next still locate
                    ' the node under its old key.
                    AllNodes.Nodes.Find(NDLstInst.Name, True)(0).ImageIndex = NDLstDeriv.ImageIndex
                    AllNodes.Nodes.Find(NDLstInst.Name, True)(0).Tag = NDLstDeriv.Tag
                    AllNodes.Nodes.Find(NDLstInst.Name, True)(0).Name = NDLstDeriv.Name
                End If
            Next
            ' ImageIndex is set before cloning, so both the original and the copy added to the
            ' second list carry icon 4. The copy includes any children.
            If isDeriv = False Then
                NDLstInst.ImageIndex = 4
                LstDeriv.Nodes.Add(NDLstInst.Clone)
            End If
        Next
        Return AllNodes
    End Function
#End Region

#Region "ListFolder"
    Public Function getLstDirectories(ByVal xString As String) As TreeNode
        Dim t As New TreeNode
        frmEventReport.Add("Récupération de la liste des répertoires : " & xString)
        Try
            xString = getDirectory(xString)
            t = New TreeNode(xString.Split(IO.Path.DirectorySeparatorChar).Last)
            For Each xStr As String In Directory.GetDirectories(xString)
                t.Nodes.Add(xStr.Split(IO.Path.DirectorySeparatorChar).Last, xStr.Split(IO.Path.DirectorySeparatorChar).Last)
                t.Nodes.Find(xStr.Split(IO.Path.DirectorySeparatorChar).Last, True)(0).Tag = xStr
            Next
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("getLstDirectories", ex)
        End Try
        Return t
    End Function
    ''' <summary>
    ''' Builds the full folder tree recursively. An unreadable subfolder fails inside its own call,
    ''' so it stays as a childless node while its siblings are still listed.
    ''' </summary>
    Private Function gLstToNode(ByVal xStr As String) As TreeNode
        Dim t As New TreeNode
        frmEventReport.Add("Création des noeuds : " & xStr)
        Try

            t = New TreeNode(xStr.Split("\").Last)
            For Each s As String In Directory.GetDirectories(xStr)
                t.Nodes.Add(gLstToNode(s))
            Next
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("gLstToNode", ex)
        End Try
        Return t.Clone
    End Function
#End Region

#Region "Files"
#Region "PathCalc"
    ''' <summary>
    ''' The registry token is resolved before the special-folder token, so a registry value that
    ''' itself contains "{name}" is expanded too. InStr returns a 1-based position, and any non-zero
    ''' result counts as True.
    ''' </summary>
    Public Function getDirectory(ByVal xString As String) As String
        Try
            frmEventReport.Add("Modification des chemins : " & xString)
            If InStr(xString, "[") Then
                xString = regGet(xString)
            End If
            If InStr(xString, "{") Then
                xString = specialFolder(xString)
            End If
        Catch ex As Exception
            xString = ""
            Dim xAdd As New DebugSend
            xAdd.addErreur("getDirectory", ex)
        End Try
        Return xString
    End Function
    ''' <summary>
    ''' i1 and i2 are 1-based InStr positions used as 0-based Substring indexes. For
    ''' "{programfiles}\Game", i1=1 and i2=14. Substring(1,13) gives "programfiles}", and the brace
    ''' is then stripped. The tail Substring(14) gives "\Game".
    ''' </summary>
    Private Function specialFolder(ByVal Key As String) As String
        Dim id As String = ""
        Dim dir As String = ""
        Dim tmp As String = ""
        Try
            frmEventReport.Add("Recherche des répertoires spécifiques : " & Key)
            Dim i1 As Integer = InStr(Key, "{")
            Dim i2 As Integer = InStr(Key, "}")
            id = Key.Substring(i1, i2 - i1).Replace("}", "")
            ' Matching ignores case. Only five names are assigned a folder from
            ' Environment.GetFolderPath.
            Select Case id.ToLower
                Case "localapplicationdata"
                    dir = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "commonapplicationdata"
                    dir = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                Case "applicationdata"
                    dir = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Case "commonprogramfiles"
                    dir = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
                Case "cookies"
                Case "desktop"
                Case "desktopdirectory"
                Case "favorites"
                Case "history"
                Case "internetcache"
                Case "mycomputer"
                Case "mydocuments"
                Case "mymusic"
                Case "mypictures"
                Case "personal"
                Case "programfiles"
                    dir = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                Case "recent"
                Case "sendto"
                Case "startmenu"
                Case "startup"
                Case "system"
                Case "templates"
            End Select
            ' Splices the folder in place of the braces: text before "{", then dir, then text
            ' after "}". For the example above the result is dir & "\Game". Any exception leaves
            ' tmp as "".
            tmp = Key.Substring(0, i1 - 1) & dir & Key.Substring(i2, Key.Length - i2)
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("specialFolder", ex)
        End Try
        Return tmp
    End Function
    ''' <summary>
    ''' Uses the same index arithmetic as specialFolder on "[keyName;valueName]". A token without
    ''' ";" makes tArr(1) throw. Either failure is caught, and the function returns "".
    ''' </summary>
    Private Function regGet(ByVal Key As String) As String
        Dim tmp As String = ""
        Dim Lo As String
        Try
            frmEventReport.Add("Recherche des répertoires registres : " & Key)
            Dim i1 As Integer = InStr(Key, "[")
            Dim i2 As Integer = InStr(Key, "]")
            Lo = Key.Substring(i1, i2 - i1).Replace("]", "")
            Dim tArr As String() = Lo.Split(";")
            ' A missing value yields the "" default. A missing key makes GetValue return Nothing,
            ' so ToString throws and the catch returns "".
            Dim Lk As String = My.Computer.Registry.GetValue(tArr(0), tArr(1), "").ToString & Key.Substring(i2, Len(Key) - i2)
            tmp = Key.Substring(0, i1 - 1) & Lk
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("regGet", ex)
        End Try
        Return tmp
    End Function
#End Region

#Region "FilesDirConcept"
    ''' <summary>
    ''' Returns True even when deletion fails; failures are only logged.
    ''' </summary>
    Public Function FileDelete(ByVal xFile As String) As Boolean
        Try
            frmEventReport.Add("Effacer le fichier : " & xFile)
            xFile = getDirectory(xFile)
            If IO.File.Exists(xFile) = True Then
                IO.File.Delete(xFile)
            End If
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("FileDelete", ex)
        End Try
        Return True
    End Function
#End Region

#Region "DirectoryMods"
    ''' <summary>
    ''' Deletes the resolved folder recursively, with all its contents, and does nothing if the
    ''' folder does not exist.
    ''' </summary>
    Public Sub DeleteMods(ByVal xFile As String)
        Try
            frmEventReport.Add("Effacer le répertoire : " & xFile)
            xFile = getDirectory(xFile)
            If IO.Directory.Exists(xFile) = True Then
                IO.Directory.Delete(xFile, True)
            End If
        Catch ex As Exception
            Dim xAdd As New DebugSend
            xAdd.addErreur("DeleteMods", ex)
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' A file name containing "OUVRIR LE JOURNAL" in any case acts as a command: it shows the event
    ''' report and skips the backup. e.Cancel is never set, so the dialog closes either way.
    ''' </summary>
    Private Sub xBox_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xBox.FileOk
        Application.DoEvents()
        If xBox.FileName.ToUpper.Contains("OUVRIR LE JOURNAL") Then
            frmEventReport.Visible = True
            Return
        End If
        frmEventReport.Add("Sauvegarde répertoire : " & xBox.FileName)
        Dim Fils As String = xBox.FileName
        Dim xZip As New zipping
        ' Zip receives only the bare archive name and the source folder taken from Tag.
        xZip.Zip(Fils.Split(IO.Path.DirectorySeparatorChar).Last, xBox.Tag.ToString)
        ' The archive is taken from the "dortanex/" folder under the temp path, named like the
        ' chosen file, and moved to the chosen location.
        System.IO.File.Move(System.IO.Path.GetTempPath() & "dortanex/" & Fils.Split(IO.Path.DirectorySeparatorChar).Last, Fils)
        Application.DoEvents()
        MsgBox("Backup finished.")
    End Sub

    ''' <summary>
    ''' Before unzipping, asks for confirmation and shows the last-write times of the folder to
    ''' overwrite and of the chosen archive.
    ''' </summary>
    Private Sub yBox_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles yBox.FileOk
        Application.DoEvents()
        frmEventReport.Add("Restauration répertoire : " & yBox.FileName)
        Dim r As MsgBoxResult = MsgBox("This will overwrite existing " & yBox.Tag.ToString.Split(IO.Path.DirectorySeparatorChar).Last & "." & vbCrLf & "Erase " & System.IO.Directory.GetLastWriteTime(yBox.Tag.ToString).ToShortDateString.Replace("/", "-") & " " & System.IO.Directory.GetLastWriteTime(yBox.Tag.ToString).ToShortTimeString.Replace(":", "-") & vbCrLf & "Write " & System.IO.Directory.GetLastWriteTime(yBox.FileName).ToShortDateString.Replace("/", "-") & " " & System.IO.Directory.GetLastWriteTime(yBox.FileName).ToShortTimeString.Replace(":", "-") & vbCrLf & vbCrLf & "Are you sure?", MsgBoxStyle.YesNo, "Backup")
        If r = MsgBoxResult.Yes Then
            Dim xZip As New zipping
            ' Drops the last segment to get the parent folder: a Tag of "C:\Games\Mods" gives
            ' "C:\Games\".
            Dim destin As String = yBox.Tag.ToString.Replace(yBox.Tag.ToString.Split(IO.Path.DirectorySeparatorChar).Last, "")
            ' Unzip reports success as a Boolean, which selects the message shown.
            If xZip.Unzip(yBox.FileName, destin) Then
                MsgBox("Backup finished.")
            Else
                MsgBox("File not unzipped")
            End If
        End If
    End Sub

End Module
