<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInt
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInt))
        Me.ImgMods = New System.Windows.Forms.ImageList(Me.components)
        Me.CMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InstallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UninstallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LuncherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSQueue = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSSCurrent = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSOperation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSSpeed = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSPB = New System.Windows.Forms.ToolStripProgressBar()
        Me.TSSPC = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TV = New System.Windows.Forms.TreeView()
        Me.WB = New System.Windows.Forms.WebBrowser()
        Me.NIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.frmCM = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuHide = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.CFMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMenu.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.frmCM.SuspendLayout()
        Me.CFMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImgMods
        '
        Me.ImgMods.ImageStream = CType(resources.GetObject("ImgMods.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgMods.TransparentColor = System.Drawing.Color.White
        Me.ImgMods.Images.SetKeyName(0, "icon_pa_toplist.gif")
        Me.ImgMods.Images.SetKeyName(1, "images.jpg")
        Me.ImgMods.Images.SetKeyName(2, "images2.jpg")
        Me.ImgMods.Images.SetKeyName(3, "icon_pa_upload.gif")
        Me.ImgMods.Images.SetKeyName(4, "icon_pa_download.gif")
        Me.ImgMods.Images.SetKeyName(5, "Up.ico")
        Me.ImgMods.Images.SetKeyName(6, "Down.ico")
        '
        'CMenu
        '
        Me.CMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InstallToolStripMenuItem, Me.UninstallToolStripMenuItem, Me.UploadToolStripMenuItem, Me.OpenFolderToolStripMenuItem, Me.LuncherToolStripMenuItem})
        Me.CMenu.Name = "CMenu"
        Me.CMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CMenu.ShowImageMargin = False
        Me.CMenu.Size = New System.Drawing.Size(120, 114)
        '
        'InstallToolStripMenuItem
        '
        Me.InstallToolStripMenuItem.Name = "InstallToolStripMenuItem"
        Me.InstallToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.InstallToolStripMenuItem.Text = "Install"
        '
        'UninstallToolStripMenuItem
        '
        Me.UninstallToolStripMenuItem.Name = "UninstallToolStripMenuItem"
        Me.UninstallToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.UninstallToolStripMenuItem.Text = "Uninstall"
        '
        'UploadToolStripMenuItem
        '
        Me.UploadToolStripMenuItem.Name = "UploadToolStripMenuItem"
        Me.UploadToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.UploadToolStripMenuItem.Text = "Upload"
        '
        'OpenFolderToolStripMenuItem
        '
        Me.OpenFolderToolStripMenuItem.Name = "OpenFolderToolStripMenuItem"
        Me.OpenFolderToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.OpenFolderToolStripMenuItem.Text = "Open Folder"
        '
        'LuncherToolStripMenuItem
        '
        Me.LuncherToolStripMenuItem.Name = "LuncherToolStripMenuItem"
        Me.LuncherToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.LuncherToolStripMenuItem.Text = "Launcher"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AllowMerge = False
        Me.StatusStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.TSQueue, Me.TSSCurrent, Me.TSSOperation, Me.TSSSpeed, Me.TSPB, Me.TSSPC, Me.TSSSize})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 569)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(969, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 20)
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        '
        'TSQueue
        '
        Me.TSQueue.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TSQueue.Image = CType(resources.GetObject("TSQueue.Image"), System.Drawing.Image)
        Me.TSQueue.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSQueue.Name = "TSQueue"
        Me.TSQueue.Size = New System.Drawing.Size(58, 20)
        Me.TSQueue.Text = "Queued"
        '
        'TSSCurrent
        '
        Me.TSSCurrent.AutoSize = False
        Me.TSSCurrent.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.TSSCurrent.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TSSCurrent.Name = "TSSCurrent"
        Me.TSSCurrent.Size = New System.Drawing.Size(200, 17)
        Me.TSSCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TSSCurrent.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'TSSOperation
        '
        Me.TSSOperation.AutoSize = False
        Me.TSSOperation.Name = "TSSOperation"
        Me.TSSOperation.Size = New System.Drawing.Size(100, 17)
        '
        'TSSSpeed
        '
        Me.TSSSpeed.AutoSize = False
        Me.TSSSpeed.Name = "TSSSpeed"
        Me.TSSSpeed.Size = New System.Drawing.Size(80, 17)
        Me.TSSSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSPB
        '
        Me.TSPB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TSPB.Name = "TSPB"
        Me.TSPB.Size = New System.Drawing.Size(200, 16)
        Me.TSPB.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'TSSPC
        '
        Me.TSSPC.AutoSize = False
        Me.TSSPC.Name = "TSSPC"
        Me.TSSPC.Size = New System.Drawing.Size(60, 17)
        '
        'TSSSize
        '
        Me.TSSSize.Name = "TSSSize"
        Me.TSSSize.Size = New System.Drawing.Size(0, 17)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TV)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WB)
        Me.SplitContainer1.Size = New System.Drawing.Size(969, 569)
        Me.SplitContainer1.SplitterDistance = 323
        Me.SplitContainer1.TabIndex = 4
        '
        'TV
        '
        Me.TV.BackColor = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(15, Byte), Integer))
        Me.TV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(131, Byte), Integer))
        Me.TV.HideSelection = False
        Me.TV.ImageIndex = 0
        Me.TV.ImageList = Me.ImgMods
        Me.TV.LineColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TV.Location = New System.Drawing.Point(0, 0)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageIndex = 0
        Me.TV.Size = New System.Drawing.Size(323, 569)
        Me.TV.TabIndex = 0
        '
        'WB
        '
        Me.WB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WB.IsWebBrowserContextMenuEnabled = False
        Me.WB.Location = New System.Drawing.Point(0, 0)
        Me.WB.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WB.Name = "WB"
        Me.WB.Size = New System.Drawing.Size(642, 569)
        Me.WB.TabIndex = 0
        Me.WB.WebBrowserShortcutsEnabled = False
        '
        'NIcon
        '
        Me.NIcon.ContextMenuStrip = Me.frmCM
        Me.NIcon.Text = "NotifyIcon1"
        Me.NIcon.Visible = True
        '
        'frmCM
        '
        Me.frmCM.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHide, Me.mnuVisible, Me.mnuClose})
        Me.frmCM.Name = "frmCM"
        Me.frmCM.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.frmCM.Size = New System.Drawing.Size(112, 70)
        '
        'mnuHide
        '
        Me.mnuHide.Name = "mnuHide"
        Me.mnuHide.Size = New System.Drawing.Size(111, 22)
        Me.mnuHide.Text = "Hide"
        '
        'mnuVisible
        '
        Me.mnuVisible.Name = "mnuVisible"
        Me.mnuVisible.Size = New System.Drawing.Size(111, 22)
        Me.mnuVisible.Text = "Show"
        '
        'mnuClose
        '
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(111, 22)
        Me.mnuClose.Text = "Close"
        '
        'CFMenu
        '
        Me.CFMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.CFMenu.Name = "CMenu"
        Me.CFMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.CFMenu.ShowImageMargin = False
        Me.CFMenu.Size = New System.Drawing.Size(145, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(144, 22)
        Me.ToolStripMenuItem1.Text = "Make a backup"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(144, 22)
        Me.ToolStripMenuItem2.Text = "Restore a backup"
        '
        'frmInt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(969, 591)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmInt"
        Me.Text = "DortaNex"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.CMenu.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.frmCM.ResumeLayout(False)
        Me.CFMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InstallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UninstallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgMods As System.Windows.Forms.ImageList
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TSQueue As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSSCurrent As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSPB As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents WB As System.Windows.Forms.WebBrowser
    Friend WithEvents TSSPC As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSSSpeed As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSSSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents NIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents frmCM As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVisible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OpenFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LuncherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CFMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSSOperation As System.Windows.Forms.ToolStripStatusLabel
End Class
