Imports System.Drawing
Imports System.Reflection
Imports KB_Master
Imports KB_Utilities

' 006 KB_Master: the pane with the Contents, Search, Favorites and Preferences tabs, shown in a
' form on a copy of the test server (tests/Data/Server) with the built client Client/ and two
' favourites (links to "Searching" and "Glossary"). Message boxes are closed and the font,
' colour and About dialogs answered through DialogAnswerer.
Public Class KBMasterTests
    Implements IDisposable

    Private Const SET_NAME As String = "Knowledge Builder Tools"
    Private ReadOnly mstrServer As String = CopyTestServer()
    Private ReadOnly mstrDocs As String = NewTempFolder()
    Private ReadOnly mobjForm As New Form
    Private ReadOnly mobjMaster As KB_Master.KB_Master
    Private ReadOnly mobjAnswerer As DialogAnswerer
    ' The answer to the next dialog other than a message box.
    Private mobjOnDialog As Action(Of Form)
    ' Each navigatepage as "path|bookmark", and the other events raised
    Private ReadOnly mlstPages As New List(Of String)
    Private ReadOnly mlstEvents As New List(Of String)

    Public Sub New()
        SetInstall(BuiltClient(), mstrServer)
        SetMyDocuments(mstrDocs)
        File.Delete(CLoadConfig.FileName)
        cWebInfo.miParent = 0
        GetType(KB_Master.KB_Master).Assembly.GetType("KB_Master.Master_General").GetField("mbIsKeyWordsLoaded").SetValue(Nothing, False)
        Dim objRepository As New CFavOCXRepository
        Assert.True(objRepository.AddNewUser())
        Assert.True(objRepository.AddNodeToFav("KBT@kb@KB_Help@kb@Navigating Content@kb@Searching"))
        Assert.True(objRepository.AddNodeToFav("KBT@kb@KB_Help@kb@Glossary"))
        mobjAnswerer = New DialogAnswerer(DialogResult.OK, Function(f)
                                                               Dim objAnswer As Action(Of Form) = mobjOnDialog
                                                               mobjOnDialog = Nothing
                                                               If objAnswer IsNot Nothing Then objAnswer(f)
                                                               Return True
                                                           End Function)
        mobjMaster = New KB_Master.KB_Master
        AddHandler mobjMaster.navigatepage, Sub(p, b) mlstPages.Add(p & "|" & b)
        AddHandler mobjMaster.evtMasterLoaded, Sub(s, e) mlstEvents.Add("loaded")
        AddHandler mobjMaster.evtResultItemSelected, Sub(s, e) mlstEvents.Add("result")
        mobjForm.Controls.Add(mobjMaster)
        mobjForm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjAnswerer.Dispose()
        mobjForm.Dispose()
        cWebInfo.miParent = 0
        File.Delete(CLoadConfig.FileName)
        Directory.Delete(mstrServer, True)
        Directory.Delete(mstrDocs, True)
    End Sub

    ' A control of the pane by its name in the designer.
    Private Function Part(Of T)(ByVal vstrName As String) As T
        Return CType(GetType(KB_Master.KB_Master).GetProperty(vstrName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mobjMaster), T)
    End Function

    Private Function Inner(Of T As Control)(ByVal vstrPart As String, ByVal vstrName As String) As T
        Return CType(Part(Of Control)(vstrPart).Controls.Find(vstrName, True)(0), T)
    End Function

    Private Function Tree() As TreeView
        Return Inner(Of TreeView)("KB_TreeView", "tvwKB")
    End Function

    Private Function FavTree() As TreeView
        Return Inner(Of TreeView)("KB_Favorites", "tvfav")
    End Function

    Private Function Keywords() As String()
        Return Inner(Of ListBox)("KB_SearchOCX", "lstKeywords").Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function Texts(ByVal vobjNodes As IEnumerable) As String()
        Return vobjNodes.Cast(Of Object)().Select(Function(o) CStr(CallByName(o, "Text", CallType.Get))).ToArray()
    End Function

    ' The first node (depth first) with this text.
    Private Function Node(ByVal vstrText As String) As TreeNode
        Return FindNode(Tree.Nodes, vstrText)
    End Function

    Private Function Page(ByVal vstrFile As String) As String
        Return mstrServer & "\Docs\" & SET_NAME & "\KB_Help\" & vstrFile
    End Function

    ' Shows the tab that holds the control (a control on a hidden tab takes no clicks).
    Private Function Shown(Of T As Control)(ByVal vobjControl As T) As T
        Dim objParent As Control = vobjControl
        Do Until TypeOf objParent Is TabPage
            objParent = objParent.Parent
        Loop
        Part(Of TabControl)("TabControl").SelectedTab = CType(objParent, TabPage)
        Return vobjControl
    End Function

    Private Sub Click(ByVal vstrButton As String)
        Shown(Part(Of Button)(vstrButton)).PerformClick()
    End Sub

    ' What a mouse click does (setting CheckBox.Checked in code raises no CheckStateChanged
    ' under Mono; a tab strip raises Click only for the mouse).
    Private Sub MouseClick(ByVal vobjControl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vobjControl, {EventArgs.Empty})
    End Sub

    ' A click on the tab strip with this tab shown.
    Private Sub ClickTab(ByVal vstrTab As String)
        Part(Of TabControl)("TabControl").SelectedTab = Part(Of TabPage)(vstrTab)
        MouseClick(Part(Of TabControl)("TabControl"))
    End Sub

    ' Loading captions the tabs and the preferences page from the string table, loads the
    ' Contents and Favorites tabs, shows the stored font and says it is loaded.
    <Fact>
    Public Sub LoadCaptionsTheTabsAndFillsThem()
        Assert.Equal({"loaded"}, mlstEvents)
        Assert.Empty(mobjAnswerer.Messages)
        Assert.Equal({"Contents", "Search", "Favorites", "Preferences"}, Texts(Part(Of TabControl)("TabControl").TabPages))
        Assert.Equal({"Content Search", "Accessibility"}, Part(Of ComboBox)("CboSelection").Items.Cast(Of String)().ToArray())
        Assert.Equal("Details...", Part(Of Button)("cmdDetails").Text)
        Assert.Equal("1.0.0.0", Part(Of Label)("lblVersion1").Text)
        Assert.Equal({"My Favorites", SET_NAME}, Texts(Tree.Nodes))
        Assert.Equal({"Searching", "Glossary"}, Texts(FavTree.Nodes))
        Assert.Equal("8", Part(Of Label)("lblCurrentFontSize").Text)
        Assert.Equal("Regular", Part(Of Label)("lblCurrentFontStyle").Text)
        Assert.False(Part(Of Button)("cmdSave").Enabled)
    End Sub

    ' The pages asked for by the Contents, Favorites and Search tabs reach the host.
    <Fact>
    Public Sub NavigatepageIsRelayedFromEachTab()
        Node("Knowledge Builder Help").Expand()
        Tree.SelectedNode = Node("Search Options")
        Assert.Equal(Page("searching.htm") & "|#options", mlstPages.Last())
        Shown(FavTree).SelectedNode = FavTree.Nodes(1)
        Assert.Equal(Page("glossary.xml") & "|", mlstPages.Last())
        mobjMaster.initiateSearch("contents")
        Assert.Equal("tabSearch", mobjMaster.strGetActiveTab())
        Inner(Of ListView)("KB_SearchOCX", "lvwResults").Items(0).Selected = True
        Assert.Equal(Page("notfound.htm") & "|", mlstPages.Last())
        Assert.Equal({"loaded", "result"}, mlstEvents)
    End Sub

    ' The chooser shows the search page (item 0) or the font and colour page (item 1); in a
    ' web browser the versions group is disabled.
    <Fact>
    Public Sub PreferencesChooserShowsOnePage()
        Dim objChooser As ComboBox = Part(Of ComboBox)("CboSelection")
        mobjMaster.launchTab("Preferences")
        Assert.Equal("tabContents", mobjMaster.strGetActiveTab())
        Part(Of TabControl)("TabControl").SelectedTab = Part(Of TabPage)("tabPreferences")

        objChooser.SelectedIndex = 0
        Assert.True(Part(Of Control)("KB_SearchProperties").Visible)
        Assert.False(Part(Of GroupBox)("grbFont").Visible)
        Assert.False(Part(Of Button)("cmdSave").Visible)
        Assert.True(Part(Of GroupBox)("grbKnowledgeInfo").Enabled)

        cWebInfo.miParent = -1
        objChooser.SelectedIndex = 1
        Assert.False(Part(Of Control)("KB_SearchProperties").Visible)
        Assert.True(Part(Of GroupBox)("grbFont").Visible)
        Assert.True(Part(Of GroupBox)("grbColor").Visible)
        Assert.False(Part(Of Button)("cmdSave").Enabled)
        Assert.False(Part(Of GroupBox)("grbKnowledgeInfo").Enabled)
    End Sub

    ' A font and a colour chosen in their dialogs are saved by Save and passed to all four tabs.
    <Fact>
    Public Sub FontAndColourAreSavedAndPassedOn()
        Dim strFont As String = FontFamily.GenericSerif.Name
        mobjOnDialog = Sub(f)
                           Part(Of FontDialog)("FontDialog").Font = New Font(strFont, 10, FontStyle.Bold)
                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                       End Sub
        Click("cmdFontChange")
        Assert.True(Part(Of Button)("cmdSave").Enabled)
        mobjOnDialog = Sub(f)
                           Part(Of ColorDialog)("ColorDialog").Color = Color.FromArgb(255, 0, 128)
                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                       End Sub
        Click("cmdColorChange")
        Click("cmdSave")

        Assert.Equal({"The settings have been saved."}, mobjAnswerer.Messages)
        For Each objFont As Font In {Tree.Font, Part(Of Control)("KB_Favorites").Font, Part(Of Control)("KB_SearchOCX").Font, Part(Of Control)("KB_SearchProperties").Font}
            Assert.Equal(strFont & " 10 True", objFont.Name & " " & objFont.Size & " " & objFont.Bold)
        Next
        Dim objOptions As New COptions
        Assert.Equal(strFont & " 10 1", objOptions.FontType & " " & objOptions.FontSize & " " & objOptions.FontStyle)
        Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(255, 0, 128)), objOptions.BackgroundColor)
        For Each strPart As String In {"KB_TreeView", "KB_Favorites", "KB_SearchOCX", "KB_SearchProperties"}
            Assert.Equal(Color.FromArgb(255, 0, 128).ToArgb(), Part(Of Control)(strPart).BackColor.ToArgb())
        Next
        Assert.False(Part(Of Button)("cmdSave").Enabled)
    End Sub

    ' Show icons is saved and given to the Contents and Favorites tabs; Restore Defaults saves
    ' the default font and colour and shows that colour, the system's control colour.
    <Fact>
    Public Sub ShowIconsAndRestoreDefaults()
        Dim objOptions As New COptions
        objOptions.FontSize = 10
        objOptions.BackgroundColor = 255
        MouseClick(Shown(Part(Of CheckBox)("chkShowIcons")))
        Click("cmdSave")
        Assert.False(New CContent().HideIcons)
        Assert.True(New CFavorites().HideIcons)
        Assert.Null(Tree.ImageList)
        Assert.False(Part(Of KB_Favorites.CKB_Fav)("KB_Favorites").ShowIcons)
        MouseClick(Part(Of CheckBox)("chkShowIcons"))
        Click("cmdSave")
        Assert.True(New CContent().HideIcons)
        Assert.False(New CFavorites().HideIcons)
        Assert.NotNull(Tree.ImageList)
        Assert.True(Part(Of KB_Favorites.CKB_Fav)("KB_Favorites").ShowIcons)

        Click("cmdRestore")
        Assert.Equal(3, mobjAnswerer.Messages.Count)
        Assert.Equal(8, objOptions.FontSize)
        Assert.Equal(&H8000000F, objOptions.BackgroundColor)
        Assert.Equal(SystemColors.Control.ToArgb(), Part(Of TabPage)("tabContents").BackColor.ToArgb())
        Assert.Equal(SystemColors.Control.ToArgb(), Tree.Parent.BackColor.ToArgb())
        Assert.Equal(8, Tree.Font.Size)
    End Sub

    ' Details shows the About box with the component files; System Info shows the machine.
    <Fact>
    Public Sub DetailsShowsTheAboutBox()
        Dim astrRows() As String = Nothing
        Dim strTitle As String = Nothing
        mobjOnDialog = Sub(f)
                           strTitle = f.Text
                           astrRows = f.Controls.OfType(Of ListView)().Single().Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray()
                           ' After this answer returns, so that the answerer closes the message box.
                           f.BeginInvoke(Sub()
                                             f.Controls.OfType(Of Button)().Single(Function(b) b.Name = "cmdSysInfo").PerformClick()
                                             f.Controls.OfType(Of Button)().Single(Function(b) b.Name = "cmdOK").PerformClick()
                                         End Sub)
                       End Sub
        Click("cmdDetails")

        Assert.Equal("About Knowledge Builder Delivery Engine", strTitle)
        Assert.Equal({"StartApp.exe", "KB_Tree.dll", "KB_Search.dll", "KB_Master.dll"}.Select(Function(n) n & "|" & FileLen(Path.Combine(BuiltClient(), "Bin", n)) & "|" & FileDateTime(Path.Combine(BuiltClient(), "Bin", n)) & "|1.0.0.0"), astrRows)
        Assert.Equal(1, mobjAnswerer.Messages.Count)
        Assert.StartsWith(Environment.OSVersion.VersionString, mobjAnswerer.Messages(0))
    End Sub

    ' The calls the host makes: tabs by name, the tree opened to a link and stepped through,
    ' a favourite located, a reload, the browser handed on.
    <Fact>
    Public Sub HostCallsReachTheTabs()
        mobjMaster.launchTab("Favorites")
        Assert.Equal("tabFavorites", mobjMaster.strGetActiveTab())
        mobjMaster.launchTab("Search")
        Assert.Equal("tabSearch", mobjMaster.strGetActiveTab())
        mobjMaster.DisplayContentsTab()
        Assert.Equal("tabContents", mobjMaster.strGetActiveTab())

        Assert.True(mobjMaster.ExpandTree("KBT@kb@KB_Help@kb@Navigating Content"))
        Assert.Equal(Page("navigating.htm") & "|", mlstPages.Last())
        mobjMaster.changenodebackcolor()
        Assert.Equal(Color.White, Tree.SelectedNode.BackColor)

        Dim objRepository As New CFavOCXRepository
        Assert.True(objRepository.AddBookFileToFav(" ", Page("kb_help.htm"), "Notes", 3))
        Assert.True(objRepository.AddBookFileToFav("Fav3", Page("readme.txt"), "Read Me", 1))
        mobjMaster.expandFavoritesTree("Fav3@kb@Read Me")
        Assert.Equal("Read Me", FavTree.SelectedNode.Text)
        Assert.Equal(Page("readme.txt") & "|", mlstPages.Last())

        Node("Knowledge Builder Help").Collapse()
        mobjMaster.RefreshDeliveryEngine()
        Assert.False(Node(SET_NAME).IsExpanded)
        Dim objBrowser As New WebBrowser
        mobjMaster.WebBrowserControl = objBrowser
        Assert.Same(objBrowser, GetType(KB_Search.KB_SearchOCX).GetField("mobjWebBrowser", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Part(Of Object)("KB_SearchOCX")))
        mobjMaster.stopSearch()
        Assert.Empty(mobjAnswerer.Messages)
    End Sub

    ' Previous and next topic as the delivery engine joins the pane: its navigatepage handler
    ' hands each page opened back as the browser's address, whose link the host then uses. A
    ' topic opened in the Favorites tab and shown in the Contents tab is opened once by
    ' ExpandTree, not again by the selection of its node.
    <Fact>
    Public Sub NextAndPreviousStepFromThePageShown()
        Dim objStartApp As Type = Assembly.Load("StartApp").GetType("StartApp.StartApp")
        Dim objShownLink As Func(Of String) = Function() mobjMaster.GetFullLinkFromPhysicalPath(New Uri(mlstPages.Last().Split("|"c)(0)).AbsoluteUri & mlstPages.Last().Split("|"c)(1))
        objStartApp.GetField("mobjBrowser", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New WebBrowser)
        objStartApp.GetProperty("mobjMaster", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, mobjMaster)
        Try
            Shown(FavTree)
            mlstPages.Clear()
            FavTree.SelectedNode = FavTree.Nodes(1)
            Assert.True(mobjMaster.ExpandTree("KBT@kb@KB_Help@kb@Glossary"))
            Assert.Equal("KBT@kb@KB_Help@kb@Glossary", objShownLink())
            mobjMaster.MoveNextOrPrevious(objShownLink(), "NextNode")
            mobjMaster.MoveNextOrPrevious(objShownLink(), "NextNode")
            mobjMaster.MoveNextOrPrevious(objShownLink(), "PreviousNode")
        Finally
            objStartApp.GetProperty("mobjMaster", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        End Try
        Assert.Equal({Page("glossary.xml") & "|", Page("glossary.xml") & "|", Page("readme.txt") & "|", Page("notfound.htm") & "|", Page("readme.txt") & "|"}, mlstPages)
        Assert.Equal("Read Me", Tree.SelectedNode.Text)
        Assert.Empty(mobjAnswerer.Messages)
    End Sub

    ' The Search tab's first click loads the keywords, later clicks keep them until the
    ' preferences change the booksets searched.
    <Fact>
    Public Sub SearchTabLoadsKeywordsOnce()
        Assert.Empty(Keywords())
        ClickTab("tabSearch")
        Assert.Contains("shortcuts", Keywords())
        Part(Of KB_Search.KB_SearchOCX)("KB_SearchOCX").SearchString("fa")
        ClickTab("tabSearch")
        Assert.Equal({"faster", "Favorites"}, Keywords())

        Dim objPage As KB_Search.KB_SearchProperties = Part(Of KB_Search.KB_SearchProperties)("KB_SearchProperties")
        objPage.HideSearchAreas = New Collection From {"My Favorites"}
        Part(Of ComboBox)("CboSelection").SelectedIndex = 0
        Shown(Inner(Of Button)("KB_SearchProperties", "cmdSave")).PerformClick()
        ClickTab("tabSearch")
        Assert.Contains("shortcuts", Keywords())
    End Sub

    ' Saved preferences reload the Contents tab (a bookset hidden) and the search options; a
    ' favourite moved reloads My Favorites in the Contents tab; a link added to the favourites
    ' from the Contents or Search tab shows in the Favorites tab.
    <Fact>
    Public Sub ChildEventsUpdateTheOtherTabs()
        Inner(Of CheckedListBox)("KB_SearchProperties", "chkContents").SetItemChecked(1, False)
        Inner(Of CheckBox)("KB_SearchProperties", "chkMatchCase").Checked = True
        Part(Of ComboBox)("CboSelection").SelectedIndex = 0
        Shown(Inner(Of Button)("KB_SearchProperties", "cmdSave")).PerformClick()
        Assert.Equal({"My Favorites"}, Texts(Tree.Nodes))
        Assert.True(Part(Of KB_Search.KB_SearchOCX)("KB_SearchOCX").MatchCase)

        Shown(FavTree).SelectedNode = FavTree.Nodes(1)
        Inner(Of Button)("KB_Favorites", "cmdMoveUp").PerformClick()
        Assert.Equal({"Glossary", "Searching"}, Texts(Tree.Nodes(0).Nodes(0).Nodes))

        Dim objContent As New CContent
        objContent.HideKB = Nothing
        mobjMaster.RefreshDeliveryEngine()
        Node("Knowledge Builder Help").Expand()
        Tree.SelectedNode = Node("Read Me")
        CType(GetType(KB_Tree.KB_TreeView).GetProperty("mnuFavorites", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Part(Of Object)("KB_TreeView")), MenuItem).PerformClick()
        Assert.Equal({"Glossary", "Searching", "Read Me"}, Texts(FavTree.Nodes))
        mobjMaster.initiateSearch("Favorites")
        Dim objResults As ListView = Inner(Of ListView)("KB_SearchOCX", "lvwResults")
        objResults.Items(0).Selected = True
        objResults.ContextMenuStrip.Items(0).PerformClick()
        Assert.Equal(4, FavTree.Nodes.Count)
    End Sub
End Class
