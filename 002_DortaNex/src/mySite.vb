''' <summary>
''' Holds the portal address and two helpers. URLrewrite rebuilds a query string: it keeps
''' id_category, substitutes the given key and value for idmods or appends them, and adds a time
''' stamp parameter t. Update asks the version service whether this build is outdated and, if the
''' user agrees, starts mk.exe with the current version.
''' </summary>
Module mySite
    Public Const MyServeur = "http://userint.modportal.example/"


    Public Function URLrewrite(ByVal URL As Uri, Optional ByVal myKey As String = "", Optional ByVal myValue As String = "") As String

        ' Rebuilds the address without its query so that only the chosen parameters are added
        ' back.
        Dim tmp As String = URL.Scheme & Uri.SchemeDelimiter & URL.Host & URL.AbsolutePath & "?"
        Dim tmpTab() As String
        Dim tmpQuery As String
        Dim tmpTabQuery() As String
        Dim tmpARG As String
        Dim addKeyValue As Boolean = True
        If URL.Query.Length Then
            tmpQuery = URL.Query.Replace("?", "")
            tmpTab = tmpQuery.Split("&")
            For Each tmpQuery In tmpTab
                tmpTabQuery = tmpQuery.Split("=")
                tmpARG = tmpTabQuery(0)
                Select Case tmpARG
                    Case "idmods"
                        ' Any idmods argument is swapped for the caller's pair, and addKeyValue
                        ' stops it from being appended a second time. Other parameters, apart from
                        ' id_category, are dropped.
                        tmp &= myKey & "=" & myValue & "&"
                        addKeyValue = False


                    Case "id_category"
                        tmp &= tmpTabQuery(0) & "=" & tmpTabQuery(1) & "&"

                End Select
            Next

        End If

        If addKeyValue Then
            tmp &= myKey & "=" & myValue & "&"
        End If
        ' Month, day, hour, minute and second are concatenated without padding or separators.
        tmp &= "t=" & Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second

        URLrewrite = tmp

    End Function

    Public Function Update() As Boolean
        Dim client As New System.Net.WebClient()
        Update = False
        If frm.ServerTest() Then


            Dim result As String = ""
            client.Headers.Add("User-Agent", "MODSCLIENT")
            result = client.DownloadString("http://www.modsupdate.example/version.php?version=" & Application.ProductVersion)

            ' Any non-empty reply counts as an update being available. Update returns True only
            ' after the user accepts and mk.exe is started.
            If result <> "" Then
                Select Case MsgBox("Please, update DortaNex with the last version", MsgBoxStyle.YesNo, "UPDATE")
                    Case MsgBoxResult.Yes
                        Dim oPRoc As New Process
                        oPRoc.StartInfo.FileName = Application.StartupPath & IO.Path.DirectorySeparatorChar & "mk.exe"
                        oPRoc.StartInfo.Arguments = Application.ProductVersion
                        oPRoc.Start()
                        Update = True

                End Select
            End If

        End If

    End Function


End Module
