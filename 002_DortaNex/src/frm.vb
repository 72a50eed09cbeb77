''' <summary>
''' Drives the main form frmInt: startup, the mods tree, the transfer queue and the progress
''' display. Ini runs first. It calls ServerTest, makes a second server request, then loads the
''' browser page and calls IniLstMods to fill the tree view TV. QueueAdd appends entries to the
''' TSQueue dropdown and starts frmInt.runNext only when frmInt.InProcess is False. avancement
''' copies a transfer event's figures into status-bar controls and the tray icon. Failed connections
''' end in DisableAll.
''' </summary>
Module frm
    ''' <summary>
    ''' Level 0 marks a root node. A node at level 2 recurses twice through Parent before returning
    ''' its root.
    ''' </summary>
    Public Function getRootNodeItem(ByVal xNode As TreeNode) As TreeNode
        If xNode.Level > 0 Then
            xNode = getRootNodeItem(xNode.Parent)
        End If
        Return xNode
    End Function
    ''' <summary>
    ''' idMods is a TV key, and the first match anywhere in the tree is used; Find(...)(0) throws if
    ''' no node has that key. UPLOAD stores the node's Name as text and its Tag as Tag, with image
    ''' 5. DOWNLOAD stores the node's Text as text and its Name as Tag, with image 6. Any other op
    ''' adds an empty item.
    ''' </summary>
    Public Function QueueAdd(ByRef op As String, ByRef idMods As String) As Boolean
        Dim xTSMIQueue As New ToolStripMenuItem
        If op.ToUpper = "UPLOAD" Then
            xTSMIQueue.Text = frmInt.TV.Nodes.Find(idMods, True)(0).Name
            xTSMIQueue.Tag = frmInt.TV.Nodes.Find(idMods, True)(0).Tag
            xTSMIQueue.ToolTipText = "UPLOAD"
            xTSMIQueue.Image = frmInt.ImgMods.Images.Item(5)
        ElseIf op.ToUpper = "DOWNLOAD" Then
            xTSMIQueue.Text = frmInt.TV.Nodes.Find(idMods, True)(0).Text
            xTSMIQueue.Tag = frmInt.TV.Nodes.Find(idMods, True)(0).Name
            xTSMIQueue.ToolTipText = "DOWNLOAD"
            xTSMIQueue.Image = frmInt.ImgMods.Images.Item(6)
        End If
        xTSMIQueue.Width = 200
        frmInt.TSQueue.DropDownItems.Add(xTSMIQueue)
        frmInt.TSQueue.AutoSize = True
        ' The new item only waits in the dropdown while a transfer is running; when idle, runNext
        ' is started at once.
        If frmInt.InProcess = False Then frmInt.runNext()
        Return True
    End Function
    ''' <summary>
    ''' Returns False only when the second request fails. If ServerTest fails, it has already called
    ''' DisableAll, and the else branch then writes the offline message.
    ''' </summary>
    Public Function Ini() As Boolean
        frmEventReport.Visible = False
        If ServerTest() Then
            Dim client As New System.Net.WebClient
            client.Headers.Add("User-Agent", "GCONCEPT")
            frmEventReport.Add("Test du serveur ")
            Try
                client.DownloadData("http://portal.example/ini.php")
            Catch ex As Exception
                Dim xEx As New DebugSend
                xEx.addErreur("ServerTest", ex)
                DisableAll(False)
                Return False
            End Try
            frmInt.WB.Navigate("http://portal.example/", Nothing, Nothing, "User-Agent: GCONCEPT" & vbCrLf)
            frmInt.StatusStrip1.ImageList = frmInt.ImgMods
            IniLstMods()
            frmInt.NIcon.Icon = frmInt.Icon
            frmInt.NIcon.Text = "DortaNex"
            frmInt.NIcon.Visible = True
            frmInt.StatusStrip1.ImageList = frmInt.ImgMods
        Else
            ' OpenNew clears any current document before DocumentText replaces it with the
            ' disconnect message.
            frmInt.WB.Document.OpenNew(False)
            frmInt.WB.DocumentText = "Connexion au site impossible. Vérifiez votre connexion ou réessayez // Disconnected, check your connection and try again."
        End If
        Return True
    End Function
    ''' <summary>
    ''' Clears TV and adds clones of the children of the first node under getModsListAll's root.
    ''' Cloning is needed because a TreeNode already held by another tree cannot be added to TV.
    ''' </summary>
    Public Function IniLstMods() As Boolean
        Application.DoEvents()
        frmEventReport.Add("Initialisation de la liste des mods ")
        Dim xList As New ModsList
        Dim LstMods As TreeNode = xList.getModsListAll().Nodes.Item(0)
        frmInt.TV.Nodes.Clear()
        For Each vitem In LstMods.Nodes
            frmInt.TV.Nodes.Add(CType(vitem, TreeNode).Clone)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Maximum is 105, so a Progress of 0–105 is accepted. "### ### ###" groups digits with spaces,
    ''' so 1234567 shows as "1 234 567" and 0 shows as an empty string.
    ''' </summary>
    Public Function avancement(ByVal e As TransfertProtocole.myEvent) As Boolean
        frmInt.TSPB.Maximum = 105
        frmInt.TSPB.Minimum = 0
        frmInt.TSPB.Value = e.Progress
        frmInt.TSSPC.Text = e.Progress.ToString & "%"
        frmInt.TSSCurrent.Text = e.Name
        frmInt.TSSSpeed.Text = e.Speed & " ko/s"
        frmInt.TSSSize.Text = e.FileDone.ToString("### ### ###") & " / " & e.FileSize.ToString("### ### ###")
        frmInt.NIcon.Text = e.Name & " (" & e.Progress & " %) | Queue:" & frmInt.TSQueue.DropDownItems.Count
        Return True
    End Function
    ''' <summary>
    ''' Any exception from the download, such as an unreachable host or an HTTP error, is logged,
    ''' triggers DisableAll and returns False.
    ''' </summary>
    Public Function ServerTest() As Boolean
        Dim client As New System.Net.WebClient
        client.Headers.Add("User-Agent", "GCONCEPT")
        frmEventReport.Add("Test du serveur ")
        Try
            client.DownloadData("http://portal.example/test.html")
        Catch ex As Exception
            Dim xEx As New DebugSend
            xEx.addErreur("ServerTest", ex)
            DisableAll(False)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Replaces the browser content with a connection-failure text and logs it. No Return is given,
    ''' so the result is the default False, which no shown caller uses.
    ''' </summary>
    Public Function DisableAll(ByVal Actif As Boolean) As Boolean
        frmInt.WB.DocumentText = "Connexion Impossible"
        frmEventReport.Add("Connexion Impossible")

    End Function
End Module
