Imports System.Xml
''' <summary>
''' Builds a TreeNode tree from the XML menu returned by the portal. Links beginning with
''' "croisement" are gathered while the tree is converted and are applied only after the whole tree
''' exists.
''' </summary>
Public Class ModsList
    Public Sub New()
        xCroisement = New ArrayList
    End Sub
    Public Function getModsListAll() As TreeNode

        getModsListAll = getListModsAll()

    End Function
    Private Function xgetXML() As String
        Dim client As New System.Net.WebClient()
        client.Headers.Add("User-Agent", "MODSCLIENT")

        xgetXML = client.DownloadString("http://userint.modportal.example/getarbo.php?no_html=1")

    End Function
    ''' <summary>
    ''' Holds raw "croisement(...;...)" entries, which XMLtoTV adds and Croisement reads. It is
    ''' created in the constructor, so XMLtoTV can add to it on first use.
    ''' </summary>
    Dim xCroisement As ArrayList
    Private Function getListModsAll() As TreeNode
        Dim tmp As String
        Dim xDoc As XmlDocument
        Dim myOBJ As XmlElement
        Dim tvMods As TreeNode
        Dim tn As New TreeNode


        ' One retry of the download. If the second attempt also throws, the exception leaves this
        ' method uncaught.
        Try
            tmp = xgetXML()
        Catch E As Exception

            tmp = xgetXML()
        End Try
        xDoc = New XmlDocument
        Try
            xDoc.LoadXml(tmp)
            myOBJ = xDoc.ChildNodes.Item(0)
            tvMods = XMLtoTV(myOBJ)
            ' The cross-links are applied only after XMLtoTV has finished, because XMLtoTV has to
            ' visit every element to collect them.
            tn = tvMods.Clone
            tn = Croisement(tn)
        Catch E As Exception
            ' On Yes the whole load runs again recursively. On No the empty TreeNode created at
            ' the top is returned.
            If MsgBox("Scripting error. Reload the script?", MsgBoxStyle.YesNo, "MODSCLIENT") = MsgBoxResult.Yes Then
                tn = getListModsAll()
            End If


        End Try

        getListModsAll = tn
    End Function

    Private Function Croisement(ByVal xNode As TreeNode) As TreeNode

        Dim tmpCroisement As String
        For Each tmpCroisement In xCroisement
            ' Example: "croisement(12;34)" becomes "12;34", and param is then ("12","34"). The
            ' nodes named "obj12" and "obj34" are passed on, which matches the Name that XMLtoTV
            ' gives an element named obj (element name plus id).
            tmpCroisement = tmpCroisement.Replace("croisement(", "")
            tmpCroisement = tmpCroisement.Replace(")", "")
            Dim param() As String = tmpCroisement.Split(";")
            xNode = disque.TreeNodeCroisement(xNode, "obj" & param(0), "obj" & param(1))
        Next tmpCroisement
        Croisement = xNode


    End Function

    Private Function XMLtoTV(ByVal Obj As System.Xml.XmlElement) As TreeNode
        Dim objChild As XmlElement
        Dim tVObj As TreeNode
        tVObj = New TreeNode(disque.getDirectory(Obj.GetAttribute("name")))
        tVObj.Name = Obj.Name & Obj.GetAttribute("id")

        ' A link that is not a croisement replaces the node with the tree from
        ' disque.getLstDirectories. The element's name and id are then put back on that tree.
        If Obj.GetAttribute("link") <> "" And Not Obj.GetAttribute("link").ToLower.StartsWith("croisement") Then

            tVObj = disque.getLstDirectories(Obj.GetAttribute("link"))
            tVObj.Text = Obj.GetAttribute("name")
            tVObj.Name = Obj.Name & Obj.GetAttribute("id")

        End If

        If Obj.GetAttribute("link").ToLower.StartsWith("croisement") Then
            ' Comma-separated entries each become one item. "croisement(1;2),croisement(3;4)" adds
            ' two items to xCroisement.
            Dim param() As String = Obj.GetAttribute("link").Split(",")
            Dim tmpCroisement As String
            For Each tmpCroisement In param
                xCroisement.Add(tmpCroisement)
            Next tmpCroisement

        End If


        ' When rep is set, Tag gets rep plus name. ImageIndex is 2 if that path is found by
        ' disque.isOnDisk, otherwise 1.
        If Obj.GetAttribute("rep") <> "" Then

            tVObj.Tag = Obj.GetAttribute("rep") & Obj.GetAttribute("name")
            If disque.isOnDisk(Obj.GetAttribute("rep") & Obj.GetAttribute("name")) Then
                tVObj.ImageIndex = 2
            Else
                tVObj.ImageIndex = 1
            End If


        End If

        ' Children are converted depth-first, and each recursive call returns a clone that is
        ' attached here.
        For Each objChild In Obj
            tVObj.Nodes.Add(XMLtoTV(objChild))
        Next

        XMLtoTV = tVObj.Clone


    End Function
    ''' <summary>
    ''' Creates a single node keyed by element name plus id, with the name attribute as its text. A
    ''' throwaway parent is used so that Nodes.Add(key, text) can build the node.
    ''' </summary>
    Private Function getTVfromOBJ(ByVal Obj As XmlElement) As TreeNode

        Dim TN As New TreeNode

        TN.Nodes.Add(Obj.Name & Obj.GetAttribute("id"), Obj.GetAttribute("name"))

        getTVfromOBJ = TN.FirstNode

    End Function
End Class
