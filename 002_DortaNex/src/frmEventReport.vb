' Keeps a timestamped text log in RTFReport and saves it to disk. Add appends each entry,
' getSystemInfo writes a header block through Add, BtClear empties the log, and BTSend opens SFD,
' whose FileOk handler writes the text.
Imports System.Windows.Forms
Public Class frmEventReport
    Private Sub frmEventReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Function getSystemInfo()
        Me.Add("************************************************")
        Me.Add("*** Today:" & Now.ToShortDateString)
        Me.Add("*** OS Version :" & Environment.OSVersion.ToString)
        Me.Add("*** DortaNex:" & Application.ProductVersion)
        Me.Add("************************************************")
        Return True
    End Function
    Public Function Add(ByVal txt As String) As Boolean
        ' Each entry begins with a line break, so the text starts with an empty line; Add("x") at
        ' a short time of 14:05 appends CRLF & "14:05=>x".
        RTFReport.Text = RTFReport.Text & vbCrLf & Now.ToShortTimeString & "=>" & txt
        Return True
    End Function

    Private Sub BtClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtClear.Click
        Me.RTFReport.Text = ""
    End Sub

    Private Sub BTSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTSend.Click

        ' Nothing is saved here; saving waits for SFD_FileOk, which runs only when the user
        ' confirms a file name.
        SFD.ShowDialog()

    End Sub

    Private Sub SFD_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SFD.FileOk
        ' The report is written to the file chosen in the dialog.
        System.IO.File.WriteAllText(SFD.FileName, RTFReport.Text)
    End Sub
End Class
