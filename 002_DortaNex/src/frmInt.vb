''' <summary>
''' Drives the main window. On load it checks mySite.Update and either exits or fills TV through
''' frm.Ini. After that it turns node clicks into context menus, page loads in WB, and upload or
''' download jobs. Jobs wait as drop-down items of TSQueue, and InProcess marks that item 0 has been
''' handed to xTransfert. runNext starts item 0 only when InProcess is False; the Complet event
''' removes that item, clears the flag and calls runNext again, so jobs run one at a time in queue
''' order. Menu handlers act on TV.SelectedNode, which the mouse-click handler sets before any menu
''' is shown.
''' </summary>
Public Class frmInt
    ''' <summary>
    ''' Declared WithEvents so its Complet and OnChange events reach the handlers below; this one
    ''' instance carries every queued job.
    ''' </summary>
    Private WithEvents xTransfert As New TransfertProtocole

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmEventReport.getSystemInfo()
        ' When mySite.Update returns True the application exits before frm.Ini runs, so TV is
        ' never filled.
        If mySite.Update Then
            Application.Exit()
        Else
            frm.Ini()
        End If
    End Sub
    Private wbIsHeaderSet As Boolean = False
    ''' <summary>
    ''' The selected node's name is saved before frm.Ini() rebuilds the tree, then used to reselect
    ''' it when it is still in the rebuilt tree.
    ''' </summary>
    Private Sub xTransfert_Complet(ByVal sender As Object, ByVal e As TransfertProtocole.myEvent) Handles xTransfert.Complet
        ' Item 0 is the job that just finished; it stays in the queue through the rebuild and is
        ' removed before runNext, so the next job moves to index 0.
        frmEventReport.Add("Fin du transfert de " & TSQueue.DropDownItems(0).Text)
        Dim NodeSelectionner As String = If(TV.SelectedNode Is Nothing, "", TV.SelectedNode.Name)
        frm.Ini()
        ' Find searches all levels, and a Count of zero converts to False, so nothing is
        ' reselected if the node is gone; AndAlso skips Find entirely when nothing was selected.
        If NodeSelectionner <> "" AndAlso TV.Nodes.Find(NodeSelectionner, True).Count Then
            TV.SelectedNode = TV.Nodes.Find(NodeSelectionner, True)(0)
        End If
        TSQueue.DropDownItems.Remove(TSQueue.DropDownItems(0))
        ' InProcess must be False before runNext, which only starts a job when the flag is clear.
        InProcess = False
        TSSCurrent.Text = "Completed"
        TSSSize.Text = ""
        TSSSpeed.Text = ""
        TSSPC.Text = ""
        runNext()
    End Sub

    Private Sub xTransfert_OnChange(ByVal sender As Object, ByVal e As TransfertProtocole.myEvent) Handles xTransfert.OnChange
        ' Progress events are passed unchanged to frm.avancement, which updates the display.
        frm.avancement(e)
    End Sub

    Public InProcess As Boolean = False
    ''' <summary>
    ''' TSQueue's drop-down items are the queue, and item 0 is the one being worked on. ToolTipText
    ''' holds the operation; Text and Tag are as frm.QueueAdd sets them. Returns True on every path.
    ''' </summary>
    Public Function runNext() As Boolean 
        frmEventReport.Add("Run Next")
        If TSQueue.HasDropDownItems And Not InProcess Then 'Si on a un element dans la queue et qu'on est pas en train de travailler
            Dim categorie As String
            Dim nod As TreeNode
                Select Case TSQueue.DropDownItems(0).ToolTipText
                Case "UPLOAD"
                        ' Find(...)(0) needs a node whose name equals the item's Text; if none
                        ' exists, indexing the empty array throws.
                        nod = TV.Nodes.Find(TSQueue.DropDownItems(0).Text, True)(0)
                        ' The category is the root node's name minus "obj", e.g. "obj3" gives "3".
                        categorie = frm.getRootNodeItem(TV.Nodes.Find(TSQueue.DropDownItems(0).Text, True)(0)).Name.Replace("obj", "")
                        xTransfert.UploadMods(TSQueue.DropDownItems(0).Tag.ToString, categorie)
                Case "DOWNLOAD"
                        ' The Tag with "mod" removed must be numeric, e.g. "mod12" gives 12; CInt
                        ' throws InvalidCastException for anything else.
                        xTransfert.InstallMods(CInt(TSQueue.DropDownItems(0).Tag.ToString.Replace("mod", "")))
            End Select
            ' A nonzero Count converts to True; item 0 is still the job just started, so its Text
            ' becomes the status label.
            If TSQueue.DropDownItems.Count Then
                TSSCurrent.Text = TSQueue.DropDownItems(0).Text
                InProcess = True
            Else
                InProcess = False
            End If
        Else
            InProcess = False
        End If
        Return True
    End Function

#Region "  NOTIFY ICON "
    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    Private Sub mnuVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVisible.Click
        Me.Visible = True
    End Sub
    Private Sub mnuHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHide.Click
        Me.Visible = False
    End Sub
#End Region

#Region "TreeVeiw"

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim URlTemp As New Uri("http://userint.modportal.example/")

        ' Copying ImageIndex keeps the node's icon unchanged when it is selected; ImageIndex is
        ' also what TV_NodeMouseClick reads to choose a menu.
        TV.SelectedNode.SelectedImageIndex = TV.SelectedNode.ImageIndex
      
        ' The test is case-insensitive on the whole path, so any node under a path containing that
        ' text gets the category page appended to the base address.
        If TV.SelectedNode.FullPath.ToLower.Contains("world at war") Then
            URlTemp = New Uri(URlTemp.AbsoluteUri & "category.php?id_category=5")
        End If

        Dim nodRoot As TreeNode = frm.getRootNodeItem(TV.SelectedNode)
        ' The root's name minus "obj" is passed under "idcat", e.g. a root named "obj3" passes
        ' "3".
        URlTemp = New Uri(mySite.URLrewrite(URlTemp, "idcat", nodRoot.Name.Replace("obj", "")))

        If TV.SelectedNode.Tag IsNot Nothing Then
            ' Only nodes with a Tag add "idmods", e.g. a node named "mod42" passes "42".
            URlTemp = New Uri(mySite.URLrewrite(URlTemp, "idmods", TV.SelectedNode.Name.Replace("mod", "")))
        End If
        ' The extra header string sets User-Agent for this request only; target frame and post
        ' data are Nothing.
        WB.Navigate(URlTemp, Nothing, Nothing, "User-Agent: PELROTO" & vbCrLf)
    End Sub

    Private Sub TV_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TV.NodeMouseClick
        ' Selecting on every click, right-click included, makes the clicked node TV.SelectedNode,
        ' which each menu handler below reads.
        TV.SelectedNode = e.Node
        If e.Node.Tag IsNot Nothing Then
            ' Menus open only on right-clicks over nodes whose Tag is non-empty text.
            If e.Button = System.Windows.Forms.MouseButtons.Right And e.Node.Tag.ToString <> "" And e.Node.Tag IsNot Nothing Then
                ' ImageIndex decides which of CMenu's first five items are enabled: 1 enables only
                ' item 0, 2 enables items 1, 3 and 4, and 4 enables items 1 through 4.
                Select Case TV.SelectedNode.ImageIndex
                    Case 1 'UP
                        CMenu.Items(0).Enabled = True
                        CMenu.Items(1).Enabled = False
                        CMenu.Items(2).Enabled = False
                        CMenu.Items(3).Enabled = False
                        CMenu.Items(4).Enabled = False
                        CMenu.Show(TV, e.Location)
                    Case 2 'DOWN
                        CMenu.Items(0).Enabled = False
                        CMenu.Items(1).Enabled = True
                        CMenu.Items(2).Enabled = False
                        CMenu.Items(3).Enabled = True
                        CMenu.Items(4).Enabled = True
                        CMenu.Show(TV, e.Location)
                    Case 4
                        CMenu.Items(0).Enabled = False
                        CMenu.Items(1).Enabled = True
                        CMenu.Items(2).Enabled = True
                        CMenu.Items(3).Enabled = True
                        CMenu.Items(4).Enabled = True
                        CMenu.Show(TV, e.Location)
                    Case Else
                        ' Any other image index shows CFMenu instead, and only when
                        ' disque.isOnDisk accepts the node's Tag.
                        If disque.isOnDisk(TV.SelectedNode.Tag.ToString) Then
                            CFMenu.Show(TV, e.Location)
                        End If
                End Select
            End If
        End If
    End Sub


#End Region
    Private Sub InstallToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstallToolStripMenuItem.Click
        frmEventReport.Add("Ajouter à la queue : Download : " & TV.SelectedNode.Name)
        ' The job is queued under the node's name, which runNext later looks up again with Find.
        frm.QueueAdd("DOWNLOAD", TV.SelectedNode.Name)
    End Sub

    Private Sub UninstallToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UninstallToolStripMenuItem.Click
        frmEventReport.Add("Effacer le mod : " & TV.SelectedNode.Name)
        disque.DeleteMods(TV.SelectedNode.Tag.ToString)
        ' The name is read after the delete but before frm.Ini rebuilds TV, then used to reselect
        ' the node if it still exists.
        Dim NodeSelectionner As String = TV.SelectedNode.Name
        frm.Ini()
        If TV.Nodes.Find(NodeSelectionner, True).Count Then
            TV.SelectedNode = TV.Nodes.Find(NodeSelectionner, True)(0)
        End If
    End Sub

    Private Sub UploadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadToolStripMenuItem.Click
        frmEventReport.Add("Ajouter à la queue : Upload : " & TV.SelectedNode.Name)
        ' The job is queued under the node's name; at run time runNext finds the node by that name
        ' to work out its category.
        frm.QueueAdd("UPLOAD", TV.SelectedNode.Name)
    End Sub
    Private Sub OpenFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenFolderToolStripMenuItem.Click
        frmEventReport.Add("Ouvrir le répertoire : " & TV.SelectedNode.Name)
        disque.OpenFolder(TV.SelectedNode.Tag.ToString)
    End Sub

    Private Sub ToolStripDropDownButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButton1.Click
        frm.IniLstMods()
    End Sub

    Private Sub LuncherToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LuncherToolStripMenuItem.Click
        Dim x As New LauncherCODWAW
        ' The new window is shown before Ini receives the node's text and Tag.
        x.Show()
        x.Ini(TV.SelectedNode.Text, TV.SelectedNode.Tag.ToString)
    End Sub


    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Both save and restore pass the selected node's Tag to disque, so they work on whatever
        ' that Tag identifies.
        disque.SaveFiles(TV.SelectedNode.Tag.ToString)
    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        disque.RestoreFiles(TV.SelectedNode.Tag.ToString)
    End Sub
    Private Sub WB_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WB.Navigating

    End Sub
    Private Sub WB_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WB.DocumentCompleted

    End Sub

    Private Sub TSSSpeed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSSSpeed.Click

    End Sub

    Private Sub ToolStripDropDownButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        frmEventReport.Visible = Not frmEventReport.Visible
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Application.Exit()
    End Sub
End Class
