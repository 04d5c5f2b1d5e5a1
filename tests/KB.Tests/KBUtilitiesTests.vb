Imports Microsoft.Win32
Imports KB_Utilities

' 012 KB_Utilities: server paths, per-user preferences and the bookset catalogue.
Public Class KBUtilitiesTests

    ' HKLM UNC & Server unless HKCU "User Server" is "True"; GetHKLMKBServer ignores the user.
    <Fact>
    Public Sub ServerPathFollowsUserServerOverride()
        ' The temp folder serves as both client and server; SetInstall leaves HKLM UNC empty and
        ' HKCU "User Server" at "False", so the machine path is just UNC "" followed by Server,
        ' which is the folder itself.
        Dim strMachine As String = NewTempFolder()
        TestRegistry.SetInstall(strMachine, strMachine)
        Dim objRegistry As New CRegistry
        Assert.Equal(strMachine, objRegistry.GetKBServer())

        ' These per-user values count only because "User Server" is "True". Each is trimmed before
        ' joining: " /srv/ " gives "/srv/", and "kb " gives "kb", so the result is "/srv/kb".
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(TestRegistry.KB_KEY)
            objKey.SetValue("UNC", " /srv/ ")
            objKey.SetValue("Server", "kb ")
            objKey.SetValue("User Server", "True")
        End Using
        Try
            Assert.Equal("/srv/kb", objRegistry.GetKBServer())
            Assert.Equal(strMachine, objRegistry.GetHKLMKBServer())
        Finally
            ' This puts "User Server" back to "False" in the registry that every test shares, so
            ' later tests read the machine server again.
            TestRegistry.SetInstall(strMachine, strMachine)
            Directory.Delete(strMachine, True)
        End Try
    End Sub

    ' Defaults with no preferences file; what one instance saves, another reads back.
    <Fact>
    Public Sub PreferencesSavedByOneInstanceAreReadByAnother()
        ' All three classes read and write this one preferences file, so deleting it makes each
        ' new instance start from the defaults.
        File.Delete(CLoadConfig.FileName)
        Try
            Dim objOptions As New COptions
            Assert.Equal("Tahoma", objOptions.FontType)
            Assert.Equal(8, objOptions.FontSize)
            Assert.Equal(&H8000000F, objOptions.BackgroundColor)
            Assert.True(New CContent().HideIcons)
            Assert.Equal(0, New CContent().HideKB.Count)
            Assert.False(New CFavorites().HideIcons)

            Dim colHidden As New Collection
            colHidden.Add("Set A")
            colHidden.Add("My Favorites")
            objOptions.FontType = "Arial"
            ' A font size of 0 is not kept: a later instance reads back the default 8.
            objOptions.FontSize = 0
            objOptions.FontStyle = 3
            objOptions.BackgroundColor = &HFF00
            Dim objContent As New CContent
            objContent.HideKB = colHidden
            objContent.HideIcons = False
            Dim objFavorites As New CFavorites
            objFavorites.HideIcons = True

            objOptions = New COptions
            Assert.Equal("Arial", objOptions.FontType)
            Assert.Equal(8, objOptions.FontSize)
            Assert.Equal(3, objOptions.FontStyle)
            Assert.Equal(&HFF00, objOptions.BackgroundColor)
            Dim colRead As Collection = New CContent().HideKB
            Assert.Equal(2, colRead.Count)
            ' The hidden booksets come back in the order they were added; a Collection is 1-based,
            ' so item 2 is the second one added.
            Assert.Equal("My Favorites", colRead(2))
            Assert.False(New CContent().HideIcons)
            Assert.True(New CFavorites().HideIcons)
        Finally
            File.Delete(CLoadConfig.FileName)
        End Try
    End Sub

    ' The catalogue of <Server>\Docs\KB_Selection.xml, each set's folder and its acronyms (both ways).
    <Fact>
    Public Sub BooksetCatalogueComesFromSelectionAndTOC()
        Dim strServer As String = NewTempFolder()
        Directory.CreateDirectory(Path.Combine(strServer, "Docs", "Set B"))
        ' Set B carries an AddDate attribute and Set A has none, so the two cases of
        ' GetKBSelectionAddDate are both covered.
        File.WriteAllText(Path.Combine(strServer, "Docs", "KB_Selection.xml"),
            "<KB_Selection_List><KBs><KB><KB_Name AddDate=""20050201"">Set B</KB_Name></KB><KB><KB_Name>Set A</KB_Name></KB></KBs></KB_Selection_List>")
        ' Set B's TOC gives its acronym SB and lists its books as B2 and then B1; only Set B has a
        ' folder and a TOC.
        File.WriteAllText(Path.Combine(strServer, "Docs", "Set B", "KB_TOC.xml"),
            "<KB_Master><KB><KB_ID>SB</KB_ID></KB><KB_Books><Book><Book_Acro>B2</Book_Acro></Book><Book><Book_Acro>B1</Book_Acro></Book></KB_Books></KB_Master>")
        TestRegistry.SetInstall(strServer, strServer)
        Try
            Dim objRepositories As New CKBContentRepositories
            Dim colProducts As Collection = objRepositories.GetAvailableProducts()
            ' "My Favorites" always comes first, and the booksets follow in the selection file's
            ' order rather than sorted order.
            Assert.Equal(New String() {"My Favorites", "Set B", "Set A"}, colProducts.Cast(Of String)().ToArray())
            ' The stored "20050201" goes through strFormatDate and comes out as a string that
            ' CDate reads as 1 February 2005.
            Assert.Equal(New Date(2005, 2, 1), CDate(New CContent().strFormatDate(objRepositories.GetKBSelectionAddDate("Set B"))))
            Assert.Equal("", objRepositories.GetKBSelectionAddDate("Set A"))

            Dim strLocation As String = objRepositories.GetKBLocationPath("Set B")
            ' The path is Server, then "\Docs\", then the set name and a trailing "\". Backslashes
            ' are used even where the platform separator differs.
            Assert.Equal(strServer & "\Docs\Set B\", strLocation)
            ' The "#top" anchor does not stop the file from being found.
            Assert.True(New cWebInfo().CheckFileExists(strLocation & "KB_TOC.xml#top"))

            Assert.Equal("SB@kb@B1@kb@Topic", objRepositories.replaceWithAcro("Set B@kb@B1@kb@Topic"))
            Assert.Equal("Set B@kb@B1@kb@Topic", New CFavOCXRepository().checkAndReplaceAcroWithBookSet("SB@kb@B1@kb@Topic"))
            Assert.Equal("Set A@kb@A1", objRepositories.replaceWithAcro("Set A@kb@A1"))
            ' The acronyms come in TOC order (B2, B1), and a set without a TOC gives an empty
            ' result.
            Assert.Equal(New String() {"B2", "B1"}, New CRepositoryStructure().GetAllBookAcros("Set B"))
            Assert.Empty(New CRepositoryStructure().GetAllBookAcros("Set A"))
        Finally
            Directory.Delete(strServer, True)
        End Try
    End Sub

    ' The favourites folder counts only once it holds its KB_TOC.xml.
    <Fact>
    Public Sub FavoritesLocationNeedsItsTOC()
        Dim strDocs As String = NewTempFolder()
        ' This points My Documents at the temp folder, so favourites are looked for under it.
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            objKey.SetValue("Personal", strDocs)
        End Using
        Try
            Directory.CreateDirectory(Path.Combine(strDocs, "KB_Favorites"))
            ' The KB_Favorites folder exists but has no KB_TOC.xml, so Location is still empty.
            Assert.Equal("", New CFavorites().Location)
            File.WriteAllText(Path.Combine(strDocs, "KB_Favorites", "KB_TOC.xml"), "<KB_Master/>")
            ' Once the TOC is present, Location is My Documents followed by "\KB_Favorites\".
            Assert.Equal(strDocs & "\KB_Favorites\", New CFavorites().Location)
        Finally
            Directory.Delete(strDocs, True)
        End Try
    End Sub

End Class
