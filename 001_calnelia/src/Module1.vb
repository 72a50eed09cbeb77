Imports System.Net

Module Module1
    ''' <summary>
    ''' The one WebClient serves both the manifest request and every file download, so the transfers
    ''' run one after another.
    ''' </summary>
    Private WithEvents xClient As New WebClient
    Sub Main(ByVal arg() As String)
        Try
            Console.WriteLine("Update on process")

            ' DownloadFile has already reported any error, so Main just stops here without
            ' starting the program.
            If Not DownloadFile(arg) Then Exit Sub

            Console.WriteLine("Downloaded")
            Console.WriteLine("Updating successfull")
            Console.WriteLine("Running the software")
            ' The program is started from the folder of the running assembly, the same folder
            ' where the files were replaced.
            Process.Start(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + IO.Path.DirectorySeparatorChar + "DortaNex.exe")
        Catch exc As Exception
            Console.WriteLine(exc.Message)
            Console.WriteLine("Try later")
        End Try

    End Sub

    ''' <summary>
    ''' Kills the first process with the given name, re-querying each pass until none are left, so
    ''' extra instances are also closed.
    ''' </summary>
    Private Function ProcessFermeture(ByVal CProcess As String) As Boolean
        Do
            If (Process.GetProcessesByName(CProcess).Count <> 0) Then
                Process.GetProcessesByName(CProcess)(0).Kill()
            End If
        Loop Until (Process.GetProcessesByName(CProcess).Count = 0)

    End Function
    Private Function DownloadFile(ByVal arg() As String)
        Try
            Console.WriteLine("Get updating information")
            ' arg(0) is sent as the current version; with no arguments this index throws and the
            ' catch below reports it.
            Dim str As String = xClient.DownloadString("http://www.updates.example/version.php?version=" + arg(0))
            Dim st() As String = str.Split(vbLf)
            Console.WriteLine("Informations getting")
            Dim s As String
            Dim s1() As String
            Dim chemin As String
            ' The reply is expected to start with an "OK" line followed by "url;relative name"
            ' lines; any other first line installs nothing but still returns True.
            If UCase(st(0)) = "OK" Then
                For Each s In st
                    If Not UCase(s) = "OK" And Not UCase(s).Trim() = "" Then
                        s1 = s.Split(";")
                        ' For example, the line "u;sub\a.exe" gives the program folder followed by
                        ' sub\a.exe.
                        chemin = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) + IO.Path.DirectorySeparatorChar + s1(1)
                        chemin = chemin.Trim()
                        Dim dossier As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location).Trim()
                        ' The full path is resolved first, so a name that uses ".." to leave the
                        ' program folder is rejected.
                        If Not IsInsideFolder(chemin, dossier) Then
                            Throw New IO.IOException("Invalid file name " + s1(1))
                        End If
                        Console.WriteLine("Downloading " + s1(1))
                        ' Processes named after the file without its extension are closed so the
                        ' file is not locked when it is replaced.
                        ProcessFermeture(IO.Path.GetFileNameWithoutExtension(s1(1)))
                        ' The file is downloaded beside the target as .bak, so the old file stays
                        ' in place until the new one has fully arrived.
                        xClient.DownloadFile(s1(0), chemin + ".bak")
                        Console.WriteLine("Downloaded " + s1(1))

                        Console.WriteLine("Installing " + s1(1))
                        IO.File.Delete(chemin)

                        My.Computer.FileSystem.RenameFile(chemin + ".bak", IO.Path.GetFileName(chemin))
                        Console.WriteLine("Installed  " + s1(1))
                    End If

                Next
            End If
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine("Try later")
            MsgBox("erreur")
        End Try
        Return False

    End Function

    Private Function IsInsideFolder(ByVal chemin As String, ByVal dossier As String) As Boolean
        ' The trailing separator keeps a folder "C:\app" from matching "C:\app2\x".
        Dim racine As String = IO.Path.GetFullPath(dossier).TrimEnd(IO.Path.DirectorySeparatorChar) + IO.Path.DirectorySeparatorChar
        Return IO.Path.GetFullPath(chemin).StartsWith(racine, StringComparison.OrdinalIgnoreCase)
    End Function

End Module
