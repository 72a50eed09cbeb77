<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.RTFReport = New System.Windows.Forms.RichTextBox
        Me.BTSend = New System.Windows.Forms.Button
        Me.BtClear = New System.Windows.Forms.Button
        Me.SFD = New System.Windows.Forms.SaveFileDialog
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.RTFReport)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BTSend)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BtClear)
        Me.SplitContainer1.Size = New System.Drawing.Size(687, 266)
        Me.SplitContainer1.SplitterDistance = 225
        Me.SplitContainer1.TabIndex = 0
        '
        'RTFReport
        '
        Me.RTFReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTFReport.Location = New System.Drawing.Point(0, 0)
        Me.RTFReport.Name = "RTFReport"
        Me.RTFReport.Size = New System.Drawing.Size(687, 225)
        Me.RTFReport.TabIndex = 0
        Me.RTFReport.Text = ""
        '
        'BTSend
        '
        Me.BTSend.Location = New System.Drawing.Point(93, 7)
        Me.BTSend.Name = "BTSend"
        Me.BTSend.Size = New System.Drawing.Size(75, 23)
        Me.BTSend.TabIndex = 1
        Me.BTSend.Text = "Save"
        Me.BTSend.UseVisualStyleBackColor = True
        '
        'BtClear
        '
        Me.BtClear.Location = New System.Drawing.Point(12, 7)
        Me.BtClear.Name = "BtClear"
        Me.BtClear.Size = New System.Drawing.Size(75, 23)
        Me.BtClear.TabIndex = 0
        Me.BtClear.Text = "Clear"
        Me.BtClear.UseVisualStyleBackColor = True
        '
        'frmEventReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 266)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmEventReport"
        Me.Text = "EventReport"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents RTFReport As System.Windows.Forms.RichTextBox
    Friend WithEvents BTSend As System.Windows.Forms.Button
    Friend WithEvents BtClear As System.Windows.Forms.Button
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
End Class
