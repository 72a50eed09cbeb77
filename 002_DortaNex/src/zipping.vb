' Packs a folder into a zip archive and extracts zip archives, using SharpZipLib. Zip copies the
' source folder into a staging folder under the system temp path, zips that staging folder with
' FastZip, then deletes it. Zip_Ancien streams a folder's top-level files into an uncompressed
' archive and raises OnChange with its progress. Unzip reads entries one after another and routes
' each name through GetEntryPath, which drops entries that would land outside the extraction
' folder.
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Public Class zipping
    ''' <summary>
    ''' Handlers receive the fraction of files done, from 0 to 1, rounded to two decimals. Only
    ''' Zip_Ancien raises it.
    ''' </summary>
    Public Delegate Sub OnChangeStatut(ByVal sender As Object, ByVal e As Double)
    Public Event OnChange As OnChangeStatut
    ''' <summary>
    ''' The archive is written to the temp folder's "dortanex" subfolder. Anything already in the
    ''' staging folder is zipped too, and the whole staging folder is deleted afterwards. Failures
    ''' surface as exceptions, since the function always returns True.
    ''' </summary>
    Public Function Zip(ByVal zipFilename As String, ByVal SourceDir As String) As Boolean
        Dim zipper As New FastZip()

        ' The leading separator is kept, so "C:\Games\MyMod" gives "\MyMod" and the copy lands in
        ' a subfolder of the staging folder.
        Dim shortName As String = SourceDir.Substring(SourceDir.LastIndexOf(Path.DirectorySeparatorChar))

        Directory.CreateDirectory(Path.GetTempPath() & "dortanex/mods" & shortName)
        CopyDir(SourceDir, Path.GetTempPath() & "dortanex/mods" & shortName)
        ' Empty subfolders of the copied tree are kept as directory entries.
        zipper.CreateEmptyDirectories = True
        ' True recurses into subfolders, so entry names are relative to the staging folder and
        ' start with the copied folder's name.
        zipper.CreateZip(Path.GetTempPath() & "dortanex/" & zipFilename, Path.GetTempPath() & "dortanex/mods", True, "")
        Directory.Delete(Path.GetTempPath() & "dortanex/mods", True)

        Return True

    End Function
    ''' <summary>
    ''' Only files directly in SourceDir are stored, and subfolders are skipped. Each entry is named
    ''' by the bare file name and stamped with the current time.
    ''' </summary>
    Public Function Zip_Ancien(ByVal zipFilename As String, ByVal SourceDir As String) As Boolean
        Dim strFiles As String() = Directory.GetFiles(SourceDir)
        Using outputStream As ZipOutputStream = New ZipOutputStream(File.Create("c:\" & zipFilename))

            outputStream.SetLevel(0)
            ' 0(store only) to 9 (means best compression)

            Dim buffer As Byte() = New Byte(4096) {}
            ' loop through all files
            Dim nombrefichier As Integer = strFiles.Count
            Dim ifichier As Integer = 0
            For Each outfilename As String In strFiles
                ' The fraction is reported before each file. For 4 files this gives 0, 0.25, 0.5
                ' and 0.75, and the final event after the loop reports 1.
                RaiseEvent OnChange(Me, CDbl(Format((ifichier / nombrefichier), "#0.00")))

                Dim entry As ZipEntry = New ZipEntry(Path.GetFileName(outfilename))
                entry.DateTime = DateTime.Now
                outputStream.PutNextEntry(entry)

                Using fs As FileStream = File.OpenRead(outfilename)

                    Dim sourceBytes As Integer = 1
                    While sourceBytes > 0
                        ' Lets the UI keep processing messages while a large file is copied.
                        Application.DoEvents()

                        sourceBytes = fs.Read(buffer, 0, buffer.Length)
                        ' The last read returns 0, so zero bytes are written and the loop ends.
                        outputStream.Write(buffer, 0, sourceBytes)
                    End While
                    ifichier += 1
                End Using
            Next
            RaiseEvent OnChange(Me, CDbl(Format((ifichier / nombrefichier), "#0.00")))

            outputStream.Finish()
        End Using
        Return True
    End Function
    Public Function Unzip(ByVal zipFilename As String, ByVal ExtractDir As String) As Boolean
        Dim complet As Boolean = True
        Dim UnZipFile As New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read))
        Dim ZipEntry As ZipEntry
        Dim UnZipFileStream As FileStream = Nothing

        Try
            ' A failure reading the first entry is not caught here: it reaches the caller after
            ' Finally closes the streams.
            ZipEntry = UnZipFile.GetNextEntry()

            System.IO.Directory.CreateDirectory(ExtractDir)

            Do While (Not ZipEntry Is Nothing)

                Dim entryPath As String = GetEntryPath(ExtractDir, ZipEntry.Name)
                If entryPath Is Nothing Then
                    ' entry resolves outside the extraction folder: not written
                ElseIf ZipEntry.IsDirectory Then
                    System.IO.Directory.CreateDirectory(entryPath)
                Else
                    Dim entryDir As String = System.IO.Path.GetDirectoryName(entryPath)
                    If System.IO.Directory.Exists(entryDir) = False Then
                        System.IO.Directory.CreateDirectory(entryDir)
                    End If

                    ' FileMode.Create overwrites a file that already exists at that path.
                    UnZipFileStream = New System.IO.FileStream(entryPath, _
                                System.IO.FileMode.Create, System.IO.FileAccess.Write)

                    Dim Buffer As Byte() = New Byte(4096) {}
                    ' ZipInputStream.Read returns decompressed bytes of the current entry only,
                    ' and 0 at the end of that entry.
                    Dim BufferData As Integer = UnZipFile.Read(Buffer, 0, 4096)
                    Do While (BufferData > 0)
                        UnZipFileStream.Write(Buffer, 0, BufferData)
                        BufferData = UnZipFile.Read(Buffer, 0, 4096)
                    Loop
                    UnZipFileStream.Close()
                End If
                ' A failure reading the next entry ends the loop and is reported, and Unzip returns
                ' False.
                Try
                    ZipEntry = UnZipFile.GetNextEntry
                Catch ex As Exception
                    ZipEntry = Nothing
                    complet = False
                    Dim s As New DebugSend()
                    s.addErreur("Unzip", ex)
                End Try
            Loop
        Finally
            If UnZipFile IsNot Nothing Then
                UnZipFile.Close()
            End If
            If UnZipFileStream IsNot Nothing Then
                UnZipFileStream.Close()
            End If
        End Try
        Return complet
    End Function
    ''' <summary>
    ''' The separator is appended so that the prefix check matches a whole folder name. With base
    ''' "C:\out\", the entry "..\evil.txt" resolves to "C:\evil.txt", and "C:\outside\x" also fails
    ''' the check, so both return Nothing. The comparison ignores case.
    ''' </summary>
    Private Shared Function GetEntryPath(ByVal baseDir As String, ByVal entryName As String) As String
        Dim basePath As String = Path.GetFullPath(baseDir)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        Dim fullPath As String = Path.GetFullPath(basePath & entryName)
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Return Nothing
        End If
        Return fullPath
    End Function
    ''' <summary>
    ''' Copies the tree recursively and overwrites files that already exist. The trailing separator
    ''' lets child names be appended directly.
    ''' </summary>
    Private Shared Sub CopyDir(ByVal fromDirPath As String, ByVal toDirPath As String)
        If toDirPath(toDirPath.Length - 1) <> Path.DirectorySeparatorChar Then

            toDirPath += Path.DirectorySeparatorChar

        End If

        If Not Directory.Exists(toDirPath) Then

            Directory.CreateDirectory(toDirPath)

        End If

        Dim fromPath As String

        For Each fromPath In Directory.GetFileSystemEntries(fromDirPath)

            If Directory.Exists(fromPath) Then

                CopyDir(fromPath, toDirPath + Path.GetFileName(fromPath))

            Else

                File.Copy(fromPath, toDirPath + Path.GetFileName(fromPath), True)

            End If

        Next
    End Sub
End Class
