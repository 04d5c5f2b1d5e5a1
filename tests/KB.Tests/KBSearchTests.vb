Imports KB_Search
Imports KB_Utilities

' 013 KB_Search: the Search tab (KB_SearchOCX) and the search preferences page
' (KB_SearchProperties), on the index 003 made of the test bookset (tests/Data/Server).
Public Class KBSearchTests
    Implements IDisposable

    Private Const SET_NAME As String = "Knowledge Builder Tools"
    Private ReadOnly mstrServer As String
    Private ReadOnly mobjForm As New Form
    Private ReadOnly mobjSearch As KB_SearchOCX
    Private ReadOnly mcolEvents As New List(Of String)

    Public Sub New()
        mstrServer = CopyTestServer()
        SetInstall(BuiltClient(), mstrServer)
        SetMyDocuments(NewTempFolder())
        ' The stored preferences as a new user has them.
        Dim objContent As New CContent
        objContent.HideKB = Nothing
        Dim objSearch As New CSearch
        objSearch.HideKB = Nothing
        objSearch.MatchCase = False
        objSearch.ExactPhrase = False
        objSearch.MultiWordSearch = 0
        mobjSearch = New KB_SearchOCX
        AddHandler mobjSearch.navigatepage, Sub(strPath, strBookmark) mcolEvents.Add("navigate " & strPath & strBookmark)
        AddHandler mobjSearch.evtResultItemSelected, Sub(s, e) mcolEvents.Add("selected")
        AddHandler mobjSearch.evtNewKBLinkAddedToFavorites, Sub(s, e) mcolEvents.Add("favorites")
        mobjForm.Controls.Add(mobjSearch)
        mobjForm.Show()
        mobjSearch.InitialLoad()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjForm.Dispose()
        Directory.Delete(mstrServer, True)
    End Sub

    Private Function Find(Of T As Control)(ByVal vobjParent As Control, ByVal vstrName As String) As T
        Return CType(vobjParent.Controls.Find(vstrName, True)(0), T)
    End Function

    Private Function Keywords() As String()
        Return Find(Of ListBox)(mobjSearch, "lstKeywords").Items.Cast(Of String)().ToArray()
    End Function

    ' "title|bookset|hits" of each topic listed.
    Private Function Topics(ByVal vstrWord As String) As String()
        mobjSearch.initiateSearch(vstrWord)
        Return Find(Of ListView)(mobjSearch, "lvwResults").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToArray()
    End Function

    ' The keyword index of the bookset, narrowed by SearchString; a search with hits, one without
    ' and an empty one, which is refused with a message.
    <Fact>
    Public Sub KeywordsAndSearch()
        Assert.Contains("Contents", Keywords())
        Assert.Contains("shortcuts", Keywords())
        mobjSearch.SearchString("fa")
        Assert.Equal({"faster", "Favorites"}, Keywords())

        Assert.Equal({"Bookset Content Cannot be Found|" & SET_NAME & "|1", "Navigating Content|" & SET_NAME & "|1"}, Topics("contents"))
        ' A first character among the server's delimiters: the word is in _Spec\MISC.xml.
        Assert.Equal({"Read Me|" & SET_NAME & "|1"}, Topics("$25"))
        Assert.Empty(Topics("zebra"))
        Using objAnswerer As New DialogAnswerer()
            Assert.Empty(Topics(" "))
            Assert.Equal({"Please type in a word to search for."}, objAnswerer.Messages)
        End Using
    End Sub

    ' MatchCase compares the case; several words must all be in a topic, or any with
    ' mwsAnyWord; ExactPhrase keeps the topics whose page holds them as that phrase.
    <Fact>
    Public Sub OptionsShapeTheMatch()
        Assert.Equal({"Favorites Link Not Found|" & SET_NAME & "|2", "Using Favorites Tab|" & SET_NAME & "|1"}, Topics("favorites"))
        mobjSearch.MatchCase = True
        Assert.Equal({"Favorites Link Not Found|" & SET_NAME & "|1"}, Topics("favorites"))

        Assert.Equal({"Bookset Content Cannot be Found|" & SET_NAME & "|2"}, Topics("Check server"))
        mobjSearch.MultiWordSearch = KB_SearchOCX.enumMultiWordSearchOption.mwsAnyWord
        Assert.Equal(2, Topics("Check server").Length)
        mobjSearch.ExactPhrase = True
        Assert.Equal({"Bookset Content Cannot be Found|" & SET_NAME & "|3"}, Topics("Check  the server"))
        Assert.Empty(Topics("the Check server"))
        mobjSearch.MatchCase = False
        Assert.Equal(1, Topics("check THE Server").Length)
    End Sub

    ' Choosing a topic navigates to its document once; it can be added to the favourites by its link.
    <Fact>
    Public Sub ChoosingATopicNavigatesAndAddsItToFavorites()
        Topics("Search")
        Dim objResults As ListView = Find(Of ListView)(mobjSearch, "lvwResults")
        objResults.Items(0).Selected = True
        objResults.Items(0).Selected = False
        objResults.Items(0).Selected = True
        Dim strPath As String = New CKBContentRepositories().GetKBLocationPath(SET_NAME) & "KB_Help\searching.htm"
        Assert.Equal({"navigate " & strPath, "selected"}, mcolEvents)

        objResults.ContextMenuStrip.Items(0).PerformClick()
        Assert.Equal("favorites", mcolEvents.Last())
        Dim strToc As String = File.ReadAllText(New CFavorites().Location & "KB_TOC.xml")
        Assert.Contains(SET_NAME & "@kb@KB_Help@kb@Navigating Content@kb@Searching", strToc)
    End Sub

    ' A bookset hidden from search gives no keywords and no topics; the favourites' own index
    ' is searched and its topic opens the favourite's document.
    <Fact>
    Public Sub HiddenBooksetIsNotSearchedButFavoritesAre()
        Dim strDoc As String = Path.Combine(mstrServer, "notes.htm")
        Dim objRepository As New CFavOCXRepository
        objRepository.AddNewUser()
        objRepository.AddBookFileToFav(" ", strDoc, "My Notes", 3)
        Dim objWords As New cFavSearchWords
        objWords.AddTitle(strDoc, "My Notes", "Fav1")
        objWords.AddFavSearchWords({"Contents"}, strDoc)
        Dim objSearch As New CSearch
        objSearch.HideKB = New Collection From {SET_NAME}

        mobjSearch.InitialLoad()
        Assert.Equal({"Contents"}, Keywords())
        Assert.Equal({"My Notes|My Favorites|1"}, Topics("contents"))
        Find(Of ListView)(mobjSearch, "lvwResults").Items(0).Selected = True
        Assert.Equal("navigate " & strDoc, mcolEvents(0))
    End Sub

    ' Save stores what changed and raises one event for each part: Contents, booksets searched,
    ' options; the Search tab takes the new options with RefreshProperties.
    <Fact>
    Public Sub PreferencesPageRaisesItsEvents()
        Dim objPage As New KB_SearchProperties
        AddHandler objPage.evtLoadTree, Sub(s, e) mcolEvents.Add("tree")
        AddHandler objPage.evtSearchLoadBookSetsSearchWords, Sub(s, e) mcolEvents.Add("booksets")
        AddHandler objPage.evtSearchLoadOtherSetting, Sub(s, e) mcolEvents.Add("options")
        mobjForm.Controls.Add(objPage)
        objPage.InitialLoad()
        Dim objSave As Button = Find(Of Button)(objPage, "cmdSave")
        objSave.PerformClick()
        Assert.Empty(mcolEvents)

        Find(Of CheckedListBox)(objPage, "chkContents").SetItemChecked(1, False)
        Assert.True(objPage.IsKBModified)
        objSave.PerformClick()
        objPage.HideSearchAreas = New Collection From {"My Favorites"}
        objSave.PerformClick()
        Find(Of CheckBox)(objPage, "chkMatchCase").Checked = True
        objSave.PerformClick()
        Assert.Equal({"tree", "booksets", "options"}, mcolEvents)
        Assert.Equal(SET_NAME, CStr(New CContent().HideKB(1)))
        Assert.Equal("My Favorites", CStr(New CSearch().HideKB(1)))
        mobjSearch.RefreshProperties()
        Assert.True(mobjSearch.MatchCase)
    End Sub
End Class
