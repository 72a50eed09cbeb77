''' <summary>
''' Reports an error of a procedure to the event report, where the user reads it and can save it.
''' </summary>
Public Class DebugSend
    Public Function addErreur(ByVal Procedure As String, ByVal ex As Exception) As Boolean
        frmEventReport.Add("Erreur : " & Procedure & " : " & ex.Message)
        Return True
    End Function
End Class
