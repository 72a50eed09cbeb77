Imports Microsoft.Win32

' The start and the tray menu, the mod tree, node selection and the right-click menus.
Public Class StartTests
    <Fact>
    Public Sub FormsAreMadeFromTheirResources()
        Using f As New frmInt
            ' Constructing a form loads its resources: the tree's image list holds seven icons,
            ' and both forms get an icon.
            Assert.Equal(7, f.ImgMods.Images.Count)
            Assert.NotNull(f.Icon)
        End Using
        Using l As New LauncherCODWAW
            Assert.NotNull(l.Icon)
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowLoadsAndItsTrayMenuHidesShowsAndClosesIt()
        Dim f As frmInt = MainWindow()
        ' Showing the window runs its load. The load writes an OS version line to the event
        ' report, shows the tray icon and builds the three top tree nodes.
        f.mnuVisible.PerformClick()
        Assert.True(f.Visible)
        Assert.Contains("*** OS Version :", Forms.frmEventReport.RTFReport.Text)
        Assert.True(f.NIcon.Visible)
        Assert.Equal(3, f.TV.Nodes.Count)
        f.mnuHide.PerformClick()
        Assert.False(f.Visible)
        ' mnuClose disposes the window instead of hiding it.
        f.mnuClose.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub AnErrorReachesTheEventReport()
        ' A bracket token with no ";value" part makes getDirectory return "". The failure goes
        ' through DebugSend, whose format is "Erreur : procedure : message", with regGet as the
        ' procedure.
        Assert.Equal("", disque.getDirectory("[HKEY_CURRENT_USER\Software\DortaNexTests]"))
        Assert.Contains("Erreur : regGet", Forms.frmEventReport.RTFReport.Text)
    End Sub

    <Fact>
    Public Sub GetDirectoryResolvesFolderAndRegistryTokens()
        Dim local As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' Token names match regardless of case: "{localApplicationData}" resolves like
        ' "{LocalApplicationData}".
        Assert.Equal(local & "/mods", disque.getDirectory("{localApplicationData}/mods"))
        ' Listed names without a folder, and unknown names, become "".
        Assert.Equal("/mods", disque.getDirectory("{Cookies}/mods"))
        ' A registry value may itself hold a {...} token.
        Registry.SetValue("HKEY_CURRENT_USER\Software\DortaNexTests", "Game", "{LocalApplicationData}/Game")
        ' "[key;value]" reads the value. The {…} token stored in that value is resolved too, and
        ' then "/mods" is appended.
        Assert.Equal(local & "/Game/mods", disque.getDirectory("[HKEY_CURRENT_USER\Software\DortaNexTests;Game]/mods"))
    End Sub

    <Fact>
    Public Sub URLrewriteKeepsTheCategoryPageAndSetsTheMod()
        ' URLrewrite keeps id_category, adds the named parameter, and ends with a t= parameter.
        ' Only the text up to "t=" is checked.
        Dim u As String = mySite.URLrewrite(New Uri("http://userint.modportal.example/category.php?id_category=5"), "idcat", "1")
        Assert.StartsWith("http://userint.modportal.example/category.php?id_category=5&idcat=1&t=", u)
        ' Only id_category and idmods survive a rewrite; idmods takes the new value in place.
        Assert.StartsWith("http://userint.modportal.example/category.php?id_category=5&idmods=11&t=", mySite.URLrewrite(New Uri(u), "idmods", "11"))
        ' With no id_category, every other parameter (x=1 here) is dropped and idmods takes the
        ' new value.
        Assert.StartsWith("http://userint.modportal.example/?idmods=12&t=", mySite.URLrewrite(New Uri("http://userint.modportal.example/?idmods=4&x=1"), "idmods", "12"))
    End Sub

    <Fact>
    Public Sub TheTreeMarksInstalledAndLocalModsAndItsMenusFollowTheIcons()
        ' The mods folder is rebuilt with only these two folders, so the icons depend on nothing
        ' from earlier tests. ToolStripDropDownButton1 is clicked before the tree is read.
        Dim mods As String = Path.Combine(GameFolder(), "mods")
        If Directory.Exists(mods) Then Directory.Delete(mods, True)
        MakeFolder(Path.Combine(mods, "zombie_island"), "mod.arena")
        MakeFolder(Path.Combine(mods, "my_map"), "mod.arena")
        MakeFolder(Path.Combine(GameFolder(), "players", "profiles", "player1"), "config.cfg")
        Dim f As frmInt = MainWindow()
        f.ToolStripDropDownButton1.PerformClick()

        Dim portal As TreeNode = f.TV.Nodes("obj1")
        ' Icon 2 marks a portal mod with a local folder (mod11 matched zombie_island), icon 1 a
        ' portal mod not installed, and icon 4 a local folder that matches no portal mod.
        Assert.Equal(2, portal.Nodes("mod11").ImageIndex)
        Assert.Equal(1, portal.Nodes("mod12").ImageIndex)
        Assert.Equal(4, portal.Nodes("my_map").ImageIndex)
        ' The local list: a matched folder takes the portal mod's name and icon.
        Dim local As TreeNode = f.TV.Nodes("obj2")
        Assert.Equal(2, local.Nodes("mod11").ImageIndex)
        Assert.Equal(4, local.Nodes("my_map").ImageIndex)

        ' Selecting a node keeps its SelectedImageIndex equal to its ImageIndex, so the icon does
        ' not change on selection.
        f.TV.SelectedNode = portal.Nodes("mod11")
        Assert.Equal(2, portal.Nodes("mod11").SelectedImageIndex)

        ' enabled raises a right-click on n, closes the CMenu it opened, and returns one digit per
        ' menu item in order, 1 for enabled.
        Dim enabled = Function(n As TreeNode) As String
                          Raise(f.TV, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(n, MouseButtons.Right, 1, 0, 0))
                          f.CMenu.Close()
                          Return String.Join("", f.CMenu.Items.Cast(Of ToolStripItem).Select(Function(i) If(i.Enabled, "1", "0")))
                      End Function
        ' Install, Uninstall, Upload, Open Folder, Launcher
        Assert.Equal("10000", enabled(portal.Nodes("mod12")))
        ' An installed portal mod turns off Install and Upload. A local-only folder also allows
        ' Upload, per the next line.
        Assert.Equal("01011", enabled(portal.Nodes("mod11")))
        Assert.Equal("01111", enabled(portal.Nodes("my_map")))
        ' obj3 lists the profiles under players/profiles. A right-click there opens CFMenu instead
        ' of CMenu.
        Dim profile As TreeNode = f.TV.Nodes("obj3").Nodes("player1")
        Raise(f.TV, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(profile, MouseButtons.Right, 1, 0, 0))
        Assert.True(f.CFMenu.Visible)
        f.CFMenu.Close()
    End Sub
End Class
