Imports System.Net
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
''' <summary>
''' Runs a mod upload or install as a two-step sequence. Step 1 starts an asynchronous WebClient
''' transfer, and that transfer's completion handler calls step 2. All steps share the single myMods
''' record and xFTPdownload client, so each instance carries one operation at a time. Progress goes
''' out through OnChange and the end of the operation through Complet.
''' </summary>
Public Class TransfertProtocole

    ''' <summary>
    ''' Keeps the previous progress sample so that each progress event can work out a KB/s rate from
    ''' the change since the last one.
    ''' </summary>
    Private Structure SpeedCalcul
        Dim LastReceived As Long
        Dim LastTime As Integer
        Dim LastSpeed As Integer
    End Structure


    Private xSpeed As New SpeedCalcul

    ''' <summary>
    ''' Payload of OnChange and Complet. As a Structure it is copied when it is raised, so handlers
    ''' get a snapshot of myMods.
    ''' </summary>
    Public Structure myEvent
        Dim idMods As Integer
        Dim filePath As String
        Dim destFile As String
        Dim destPath As String
        Dim Name As String
        Dim icoIndex As Integer
        Dim Progress As Integer
        Dim Speed As String
        Dim FileSize As Long
        Dim FileDone As Long
        Dim CategorieIndex As String
        Dim Operation As String

    End Structure
    Private myMods As myEvent

    Public Delegate Sub CompletStatut(ByVal sender As Object, ByVal e As myEvent)
    Public Delegate Sub OnChangeStatut(ByVal sender As Object, ByVal e As myEvent)

    Public Event OnChange As OnChangeStatut
    Public Event Complet As CompletStatut

    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whatever instance is assigned, including
    ''' the new client created in upload step 1.
    ''' </summary>
    Private WithEvents xFTPdownload As New WebClient
    Private WithEvents xZipping As New zipping
    Public Function UploadMods(ByVal Mods As String, ByVal Cat As String) As Boolean


        myMods.filePath = Mods
        ' Name is the last path segment, so on Windows "C:\mods\Foo" gives "Foo". The method
        ' returns True at once, and the real outcome arrives through events.
        Dim MyTab() As String = Split(myMods.filePath, Path.DirectorySeparatorChar)
        myMods.Name = MyTab(UBound(MyTab))
        myMods.CategorieIndex = Cat
        UploadProcess(1)
        Return True


    End Function
    Private Function UploadProcess(ByVal xStep As Integer) As Boolean
        Dim client As New System.Net.WebClient()
        client.Headers.Add("User-Agent", "MODSCLIENT")
        Dim result As String = ""
        Select Case xStep

            Case 1
                Try

                    result = client.DownloadString("http://userint.modportal.example/getModsRep.php?no_html=1")
                    myMods.destFile = result.Split(";")(0) & ".zip"
                    myMods.destPath = result.Split(";")(1)
                    myMods.Speed = "Zip"
                    RaiseEvent OnChange(Me, myMods)
                    ' DoEvents lets the UI process the "Zip" status before the zipping call blocks
                    ' the thread.
                    Application.DoEvents()
                    xZipping.Zip(myMods.destFile & ".bak", myMods.filePath)
                    ' The archive is written with a .bak suffix and renamed afterwards. The rename
                    ' expects it in the temp dortanex folder, and that folder path is also what is
                    ' uploaded.
                    My.Computer.FileSystem.RenameFile(Path.GetTempPath & "dortanex/" & myMods.destFile & ".bak", myMods.destFile)
                    result = Path.GetTempPath & "dortanex/" & myMods.destFile
                    xFTPdownload = New WebClient
                    xFTPdownload.Headers.Add("User-Agent", "MODSCLIENT")
                    xFTPdownload.Credentials = New NetworkCredential("upload@modsupdate.example", "PASSWORD_PLACEHOLDER")
                    ' STOR asks for an FTP store. When it completes, UploadFileCompleted calls
                    ' step 2.
                    xFTPdownload.UploadFileAsync(New Uri(myMods.destPath & myMods.destFile), "STOR", result)


                Catch E As Exception
                    MsgBox("Scripting error, try again!")
                    Dim xDebug As New DebugSend
                    xDebug.addErreur("UploadProcess", E)
                    ' Complet is raised on failure so the caller can close the operation even
                    ' though no upload started.
                    RaiseEvent Complet(Me, myMods)
                End Try
            Case 2
                Try
                    ' Size in MB to two decimals, measured before the temp file is deleted. For
                    ' example, 3,145,728 bytes gives "3.00".
                    Dim FileSize As Double = FileLen(Path.GetTempPath & "dortanex/" & myMods.destFile) / 1024 / 1024
                    Dim xFileSize As String = Format(FileSize, "#0.00")

                    disque.FileDelete(Path.GetTempPath & "dortanex/" & myMods.destFile)


                    client.DownloadString(myMods.destPath.Replace("ftp://", "http://").Replace("ftp.", "www.") & "mouve.php?file=" & myMods.destFile)
                    Dim tmpModsTable() As String = Split(myMods.filePath, Path.DirectorySeparatorChar)
                    Dim xModsName As String = tmpModsTable(UBound(tmpModsTable))

                    client.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
                    ' Each value is URL-escaped so that "&" or "=" in a name cannot split the form
                    ' fields. filepath points into the validation/ subfolder of the destination.
                    Dim myPostdata As String = "no_html=1&modsname=" & Uri.EscapeDataString(xModsName) & "&cat=" & Uri.EscapeDataString(myMods.CategorieIndex) & "&filesize=" & Uri.EscapeDataString(xFileSize) & "&filepath=" & Uri.EscapeDataString(myMods.destPath & "validation/" & myMods.destFile) & "&folder=" & Uri.EscapeDataString(myMods.filePath & "\" & myMods.destFile)

                    client.UploadData("http://userint.modportal.example/getModsRep.php", System.Text.Encoding.ASCII.GetBytes(myPostdata))
                Catch E As Exception
                    MsgBox("Scripting error, try again!")
                    Dim xDebug As New DebugSend
                    xDebug.addErreur("UploadProcess", E)
                End Try
                ' Complet is raised whether or not the step-2 calls succeeded.
                RaiseEvent Complet(Me, myMods)

        End Select

        Return True


    End Function
    Private Sub xFTPdownload_UploadFileCompleted(ByVal sender As Object, ByVal e As System.Net.UploadFileCompletedEventArgs) Handles xFTPdownload.UploadFileCompleted

        ' Step 2 runs only if the transfer ended without error or cancellation. Otherwise the temp
        ' archive is removed and the caller is notified.
        If e.Error Is Nothing And Not e.Cancelled Then
            UploadProcess(2)
        Else
            disque.FileDelete(Path.GetTempPath & "dortanex/" & myMods.destFile)
            MsgBox("File not uploaded")
            RaiseEvent Complet(Me, myMods)
        End If
    End Sub

    Private Sub xFTPdownload_UploadProgressChanged(ByVal sender As Object, ByVal e As System.Net.UploadProgressChangedEventArgs) Handles xFTPdownload.UploadProgressChanged
        ' The upload percentage is doubled and clamped below, so 30 shows as 60 and anything from
        ' 50 up shows as 100.
        myMods.Progress = e.ProgressPercentage * 2
        myMods.FileSize = e.TotalBytesToSend
        myMods.FileDone = e.BytesSent
        ' Masking the sign bit keeps the tick value non-negative after Environment.TickCount wraps
        ' past Integer.MaxValue.
        Dim TickNow As Integer = Environment.TickCount And Integer.MaxValue

        ' Skips the update when two events arrive in the same tick, which would otherwise divide
        ' by zero.
        If TickNow <> xSpeed.LastTime Then
            ' 512,000 bytes over 1000 ms gives 500 KB/s. The displayed speed is the mean with the
            ' previous sample, so a previous 300 shows as 400.0.
            Dim Speed As Integer = FormatNumber((e.BytesSent - xSpeed.LastReceived) / 1024 / ((TickNow - xSpeed.LastTime) / 1000), 0)
            xSpeed.LastTime = TickNow
            xSpeed.LastReceived = e.BytesSent
            myMods.Speed = FormatNumber((xSpeed.LastSpeed + Speed) / 2, 1)
            xSpeed.LastSpeed = Speed
        End If
        If myMods.Progress > 100 Then
            myMods.Progress = 100

        End If
        RaiseEvent OnChange(Me, myMods)

    End Sub

    ''' <summary>
    ''' Fetches the mod's details, sets icon 4 and starts the download. It returns True before the
    ''' transfer finishes.
    ''' </summary>
    Public Function InstallMods(ByVal idMods As Integer) As Boolean


        myMods = getInfoFromWeb(idMods)
        myMods.icoIndex = 4

        InstallModsProcedure(1)
        Return True
    End Function
    Private Function InstallModsProcedure(ByVal xStep As Integer) As Boolean

        Select Case xStep

            Case 1

                Try
                    myMods.Operation = "Download"
                    xFTPdownload.Headers.Add("User-Agent", "MODSCLIENT")
                    xFTPdownload.Credentials = New NetworkCredential("upload@modportal.example", "PASSWORD_PLACEHOLDER")
                    ' The folder is created first because getInfoFromWeb places destFile inside
                    ' it.
                    If Not disque.isOnDisk(Path.GetTempPath & "dortanex\") Then
                        disque.createDirectory(Path.GetTempPath & "dortanex\")
                    End If
                    xFTPdownload.DownloadFileAsync(New Uri(myMods.filePath), myMods.destFile)
                Catch E As Exception


                    Dim xDebug As New DebugSend
                    xDebug.addErreur("InstallModsProcedure", E)
                    myMods.Operation = "Error"
                    RaiseEvent Complet(Me, myMods)
                End Try
            Case 2
                myMods.Operation = "Unzipping"
                RaiseEvent OnChange(Me, myMods)
                ' A failed unzip only shows a message. The archive is still deleted, the server is
                ' still told of the download, and Complet is still raised.
                If Not xZipping.Unzip(myMods.destFile, myMods.destPath) Then MsgBox("File not unzipped")
                disque.FileDelete(myMods.destFile)
                Dim client As New WebClient
                client.Headers.Add("User-Agent", "MODSCLIENT")

                client.DownloadString("http://userint.modportal.example/getMods.php?no_html=1&op=dwnled&idmods=" & myMods.idMods)


                RaiseEvent Complet(Me, myMods)

        End Select
        Return True
    End Function
    Private Sub xFTPdownload_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles xFTPdownload.DownloadFileCompleted

        ' Success is judged by whether the file exists on disk, not by the event's error field.
        If (disque.isOnDisk(myMods.destFile)) Then
            InstallModsProcedure(2)


        Else
            MsgBox("File not downloaded")
            RaiseEvent Complet(Me, myMods)

        End If
    End Sub
    Private Sub xFTPdownload_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles xFTPdownload.DownloadProgressChanged
        ' Percent is set only when the total size is known. For example, 250 of 1000 bytes gives
        ' 25.
        If e.TotalBytesToReceive > 0 Then myMods.Progress = Int((100 * e.BytesReceived) / e.TotalBytesToReceive)
        myMods.FileSize = e.TotalBytesToReceive
        myMods.FileDone = e.BytesReceived

        Dim Speed As Integer
        Dim TickNow As Integer = Environment.TickCount And Integer.MaxValue

        ' Speed is recomputed at most every 500 ms. Unlike the upload handler, the displayed value
        ' is the raw rate to one decimal and is not averaged.
        If TickNow > xSpeed.LastTime + 500 Then
            Speed = FormatNumber((e.BytesReceived - xSpeed.LastReceived) / 1024 / ((TickNow - xSpeed.LastTime) / 1000), 0)
            myMods.Speed = FormatNumber((e.BytesReceived - xSpeed.LastReceived) / (1024 * ((TickNow - xSpeed.LastTime) / 1000)), 1)
            xSpeed.LastReceived = e.BytesReceived
            xSpeed.LastTime = TickNow
            xSpeed.LastSpeed = Speed
        End If

         RaiseEvent OnChange(Me, myMods)
    End Sub
    Private Function getInfoFromWeb(ByVal idMods As Integer) As myEvent
        Dim infoMods As New myEvent
        Try
            infoMods.idMods = idMods


            Dim client As New WebClient
            client.Headers.Add("User-Agent", "MODSCLIENT")

            Dim httpResult As String = client.DownloadString("http://userint.modportal.example/getMods.php?no_html=1&idmods=" & infoMods.idMods)
            Dim xml As New XmlDocument()
            xml.LoadXml(httpResult)


            Dim result As XmlNode
            ' Expects the reply root's first child to hold name, path and rep elements.
            result = xml.ChildNodes(0).FirstChild
            infoMods.Name = result.SelectSingleNode("name").InnerText
            infoMods.filePath = result.SelectSingleNode("path").InnerText

            ' GetFullPath resolves ".." segments, so a name like "..\x" resolves outside the temp
            ' folder. It fails the prefix test and throws, which the Catch below handles.
            Dim tempFolder As String = Path.GetFullPath(Path.GetTempPath & "dortanex\")
            Dim zipFile As String = Path.GetFullPath(Path.Combine(tempFolder, infoMods.Name & ".zip"))
            If Not zipFile.StartsWith(tempFolder, StringComparison.OrdinalIgnoreCase) Then
                Throw New IOException("Invalid mod name: " & infoMods.Name)
            End If
            infoMods.destFile = zipFile
            infoMods.destPath = disque.getDirectory(result.SelectSingleNode("rep").InnerText)
        Catch E As Exception
            Dim Debug As New DebugSend
            Debug.addErreur("getInfoFromWeb", E)
            ' Yes retries recursively. No returns whatever fields were filled before the failure.
            If MsgBox("Scripting error. Reload the script?", MsgBoxStyle.YesNo, "MODSCLIENT") = MsgBoxResult.Yes Then

                infoMods = getInfoFromWeb(idMods)
            End If

        End Try

        getInfoFromWeb = infoMods

    End Function
    ''' <summary>
    ''' The zipping progress is a fraction, so 0.42 becomes 42.
    ''' </summary>
    Private Sub xZipping_OnChange(ByVal sender As Object, ByVal e As Double) Handles xZipping.OnChange
        myMods.Progress = e * 100
        RaiseEvent OnChange(Me, myMods)
    End Sub
End Class
