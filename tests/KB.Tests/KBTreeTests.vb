Imports System.Reflection
Imports System.Xml
Imports KB_Tree
Imports KB_Utilities

' 007 KB_Tree: the Contents tab (KB_TreeView, shown on a form) on a copy of the test server
' tests/Data/Server (bookset "Knowledge Builder Tools", acronym KBT), with the built client
' Client/ (its string table, and Bin/SurfPrint.exe, the print program's stand-in, which logs
' each request to Bin/SurfPrint.log) and a temporary My Documents.
Public Class KBTreeTests
    Implements IDisposable

    Private Const SET_NAME As String = "Knowledge Builder Tools"
    Private Shared ReadOnly mstrClient As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(KBTreeTests).Assembly.Location), "..", "..", "..", "..", "Client"))
    Private Shared ReadOnly mstrPrintLog As String = Path.Combine(mstrClient, "Bin", "SurfPrint.log")
    Private ReadOnly mstrServer As String = CopyTestServer()
    Private ReadOnly mstrDocs As String = NewTempFolder()
    Private ReadOnly mobjForm As New Form
    Private ReadOnly mobjTree As KB_TreeView
    ' Each navigatepage as "path|bookmark"
    Private ReadOnly mlstPages As New List(Of String)

    Public Sub New()
        SetInstall(mstrClient, mstrServer)
        SetMyDocuments(mstrDocs)
        File.Delete(CLoadConfig.FileName)
        File.Delete(mstrPrintLog)
        ' A user's favourites folder, as the Favorites tab makes it at its first load.
        Assert.True(New CFavOCXRepository().AddNewUser())
        mobjTree = New KB_TreeView
        AddHandler mobjTree.navigatepage, Sub(p, b) mlstPages.Add(p & "|" & b)
        mobjForm.Controls.Add(mobjTree)
        mobjForm.Show()
        mobjTree.InitialLoad()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjForm.Close()
        File.Delete(CLoadConfig.FileName)
        Directory.Delete(mstrServer, True)
        Directory.Delete(mstrDocs, True)
    End Sub

    Private ReadOnly Property Tree() As TreeView
        Get
            Return CType(mobjTree.Controls("tvwKB"), TreeView)
        End Get
    End Property

    ' The first node (depth first) with this text.
    Private Function Node(ByVal vstrText As String) As TreeNode
        Return FindNode(Tree.Nodes, vstrText)
    End Function

    Private Shared Function Texts(ByVal vobjNodes As TreeNodeCollection) As String()
        Return vobjNodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    ' The server file of a page of the help book, as the tree names it.
    Private Function Page(ByVal vstrFile As String) As String
        Return mstrServer & "\Docs\" & SET_NAME & "\KB_Help\" & vstrFile
    End Function

    Private Sub SelectNode(ByVal vstrText As String)
        Node("Knowledge Builder Help").Expand()
        Tree.SelectedNode = Node(vstrText)
    End Sub

    ' A menu item of the right-click menu.
    Private Sub Click(ByVal vstrMenu As String)
        CType(GetType(KB_TreeView).GetProperty(vstrMenu, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mobjTree), MenuItem).PerformClick()
    End Sub

    ' The print requests logged by the SurfPrint stand-in, once there are vintCount of them.
    Private Shared Function Prints(ByVal vintCount As Integer) As String()
        Dim dtEnd As Date = Now.AddSeconds(30)
        Do
            Application.DoEvents()
            If File.Exists(mstrPrintLog) Then
                Dim astrLines() As String = File.ReadAllLines(mstrPrintLog)
                If astrLines.Length >= vintCount OrElse Now > dtEnd Then Return astrLines
            ElseIf Now > dtEnd Then
                Return New String() {}
            End If
            Threading.Thread.Sleep(100)
        Loop
    End Function

    ' My Favorites first, then each bookset with "All", its categories and "Other Category"; a
    ' book with an outline gets a placeholder child. A bookset hidden in the preferences is left out.
    <Fact>
    Public Sub InitialLoadListsFavoritesThenBooksetsByCategory()
        Assert.Equal({"My Favorites", SET_NAME}, Texts(Tree.Nodes))
        Assert.Equal({"All"}, Texts(Tree.Nodes(0).Nodes))
        Assert.Equal({"All", "Getting Started", "Reference", "Other Category"}, Texts(Tree.Nodes(1).Nodes))
        Assert.Equal({"Knowledge Builder Help", "Quick Reference", "Release Notes"}, Texts(Tree.Nodes(1).Nodes(0).Nodes))
        Assert.Equal({"Quick Reference"}, Texts(Tree.Nodes(1).Nodes(2).Nodes))
        Assert.Equal({"Release Notes"}, Texts(Tree.Nodes(1).Nodes(3).Nodes))
        Assert.Equal("<KB>" & SET_NAME & "@kb@QREF<-KB->" & SET_NAME & "\Manuals\quickref.pdf</KB/>pdf", Tree.Nodes(1).Nodes(2).Nodes(0).Tag)
        Assert.Equal({"Loading..."}, Texts(Tree.Nodes(1).Nodes(1).Nodes(0).Nodes))

        Dim colHidden As New Collection
        colHidden.Add(SET_NAME)
        Dim objContent As New CContent
        objContent.HideKB = colHidden
        mobjTree.InitialLoad()
        Assert.Equal({"My Favorites"}, Texts(Tree.Nodes))
    End Sub

    ' Expanding a book reads its outline (H1 to H3, bookmarks, a heading without a file).
    <Fact>
    Public Sub ExpandingABookLoadsItsOutline()
        Dim objBook As TreeNode = Node("Knowledge Builder Help")
        objBook.Expand()

        Assert.Equal({"Navigating Content", "Using Favorites Tab", "Glossary", "Read Me", "Troubleshooting"}, Texts(objBook.Nodes))
        Assert.Equal({"Search Options"}, Texts(Node("Searching").Nodes))
        Assert.Equal("<KB>" & SET_NAME & "@kb@KB_Help@kb@Navigating Content@kb@Searching@kb@Search Options<-KB->" & SET_NAME & "\KB_Help\searching.htm#options</KB/>htm", Node("Search Options").Tag)
        Assert.Equal("<KB>" & SET_NAME & "@kb@KB_Help@kb@Troubleshooting", Node("Troubleshooting").Tag)
        Assert.Equal({"Bookset Content Cannot be Found", "Favorites Link Not Found"}, Texts(Node("Troubleshooting").Nodes))
    End Sub

    ' With the server's Docs folder gone, expanding says so once and leaves the book empty.
    <Fact>
    Public Sub ExpandingWithoutDocsFolderShowsTheServerHelp()
        Directory.Move(mstrServer & "/Docs", mstrServer & "/Moved")
        Using objAnswerer As New DialogAnswerer()
            Node("Knowledge Builder Help").Expand()
            Assert.Equal(1, objAnswerer.Messages.Count)
            Assert.StartsWith("The Knowledge Builder was unable to access the defined server.", objAnswerer.Messages(0))
        End Using
        Assert.Empty(Node("Knowledge Builder Help").Nodes)
        Directory.Move(mstrServer & "/Moved", mstrServer & "/Docs")
    End Sub

    ' A topic opens its page on the server with its bookmark; a heading without a file opens none.
    <Fact>
    Public Sub SelectingATopicNavigatesToItsPage()
        SelectNode("Search Options")
        SelectNode("Troubleshooting")
        Tree.SelectedNode = Node("Quick Reference")

        Assert.Equal({Page("searching.htm") & "|#options", mstrServer & "\Docs\" & SET_NAME & "\Manuals\quickref.pdf|"}, mlstPages)
    End Sub

    ' Print > Current Node sends the page without its bookmark; an XML page is first converted
    ' to HTML in KB_Favorites\ConvertedXML; a Word document is not printed.
    <Fact>
    Public Sub PrintCurrentNodeSendsThePage()
        SelectNode("Search Options")
        Click("mnuPrint_CurrentNode")
        Assert.Equal({"/S|" & Page("searching.htm")}, Prints(1))

        SelectNode("Glossary")
        Click("mnuPrint_CurrentNode")
        Dim strHtml As String = mstrDocs & "\KB_Favorites\ConvertedXML\glossary.html"
        Assert.Equal("/S|" & strHtml, Prints(2)(1))
        Assert.Contains("Topic", File.ReadAllText(strHtml.Replace("\", "/")))

        Using objAnswerer As New DialogAnswerer()
            SelectNode("Release Notes")
            Click("mnuPrint_CurrentNode")
            Assert.Equal({"Word documents are not printed from here. Open the document in Word to print it."}, objAnswerer.Messages)
        End Using
        Assert.Equal(2, Prints(2).Length)
    End Sub

    ' A print that fails (My Documents a relative folder that is not there) shows its cause.
    <Fact>
    Public Sub PrintErrorShowsItsCause()
        SetMyDocuments("kbtest_missing")
        Using objAnswerer As New DialogAnswerer()
            SelectNode("Search Options")
            Click("mnuPrint_CurrentNode")
            Assert.Equal("Error printing the current node : Path not found: kbtest_missing\KB_Favorites\ConvertedXML\", objAnswerer.Messages.Last())
        End Using
    End Sub

    ' Print > Complete Section sends the node and its subtree, each page once.
    <Fact>
    Public Sub PrintCompleteSectionSendsTheSubtree()
        SelectNode("Navigating Content")
        Click("mnuPrint_CompleteSection")

        Assert.Equal({"/F|" & Page("navigating.htm") & "|" & Page("searching.htm")}, Prints(1))
    End Sub

    ' Print > Entire Book (on its own thread) sends a cover page, a contents page of the H1
    ' headings and every page of the book the selected topic is in.
    <Fact>
    Public Sub PrintEntireBookSendsCoverContentsAndBook()
        SelectNode("Searching")
        Click("mnuPrint_EntireBook")

        Dim astrPrints() As String = Prints(3)
        Dim strFavorites As String = mstrDocs & "\KB_Favorites\"
        Assert.Equal(3, astrPrints.Length)
        Assert.Contains("/1/2/3/4|" & strFavorites & "KBPrint_Cover.htm", astrPrints)
        Assert.Contains("/1/2/3/4|" & strFavorites & "KBPrint_TOC.htm", astrPrints)
        Assert.Contains("/1/2/3/4/F|" & String.Join("|", {"kb_help.htm", "navigating.htm", "searching.htm", "favorites.htm"}.Select(AddressOf Page)) &
                        "|" & strFavorites & "ConvertedXML\glossary.html|" & Page("notfound.htm") & "|" & Page("favnotfound.htm"), astrPrints)
        Assert.Contains("<h1 Align=Right>Knowledge Builder Help</h1>", File.ReadAllText(mstrDocs & "/KB_Favorites/KBPrint_Cover.htm"))
        Assert.Contains("<h2>Troubleshooting</h2>", File.ReadAllText(mstrDocs & "/KB_Favorites/KBPrint_TOC.htm"))
    End Sub

    ' Add to Favorites stores the node's link as a new favourite, says so and reloads My
    ' Favorites, where it opens the linked page; ReloadFavorites shows later changes.
    <Fact>
    Public Sub AddToFavoritesAddsTheLinkToMyFavorites()
        Dim intAdded As Integer
        AddHandler mobjTree.evtNewKBLinkAddedToFavorites, Sub(s, e) intAdded += 1
        SelectNode("Searching")
        Click("mnuFavorites")
        SelectNode("Glossary")
        Click("mnuFavorites")

        Assert.Equal(2, intAdded)
        Dim objToc As New XmlDocument
        objToc.Load(mstrDocs & "/KB_Favorites/KB_TOC.xml")
        Assert.Equal(SET_NAME & "@kb@KB_Help@kb@Navigating Content@kb@Searching", objToc.SelectSingleNode("//Book[Book_Name='Searching']/Book_File[@type='FullLink']").InnerText)
        Assert.Equal({"Searching", "Glossary"}, Texts(Tree.Nodes(0).Nodes(0).Nodes))

        mlstPages.Clear()
        Tree.SelectedNode = Tree.Nodes(0).Nodes(0).Nodes(0)
        Assert.Equal({Page("searching.htm") & "|"}, mlstPages)

        ' A change made on the Favorites tab: KB_Master has the tree reload My Favorites.
        Assert.True(New CFavOCXRepository().DeleteNode("Fav1"))
        mobjTree.ReloadFavorites()
        Assert.Equal({"Glossary"}, Texts(Tree.Nodes(0).Nodes(0).Nodes))
    End Sub

    ' Copy Reference Link puts the node's link, with the bookset's acronym, on the clipboard.
    <Fact>
    Public Sub CopyReferenceLinkCopiesTheAcronymLink()
        SelectNode("Search Options")
        Click("mnuCopy")

        Assert.Equal("KBT@kb@KB_Help@kb@Navigating Content@kb@Searching@kb@Search Options", Clipboard.GetText())
    End Sub

    ' Help opens "Navigating Content" of the help book, or "Bookset Content Cannot be Found"
    ' when that page is missing.
    <Fact>
    Public Sub HelpOpensTheHelpPage()
        Click("mnuHelp")
        File.Delete(Page("navigating.htm").Replace("\", "/"))
        Click("mnuHelp")

        Assert.Equal({Page("navigating.htm") & "|", Page("notfound.htm") & "|"}, mlstPages)
    End Sub

    <Fact>
    Public Sub CloseAllCollapsesTheTree()
        SelectNode("Searching")
        Click("mnuCloseAll")

        Assert.False(Tree.Nodes.Cast(Of TreeNode)().Any(Function(n) n.IsExpanded))
    End Sub

    ' ExpandTree opens the tree down to a link (acronym form), selects its node and opens its page.
    <Fact>
    Public Sub ExpandTreeLocatesTheLink()
        Assert.True(mobjTree.ExpandTree("KBT@kb@KB_Help@kb@Troubleshooting@kb@Favorites Link Not Found", False))

        Assert.Equal("Favorites Link Not Found", Tree.SelectedNode.Text)
        Assert.True(Node("Troubleshooting").IsExpanded)
        Assert.Equal(Page("favnotfound.htm") & "|", mlstPages.Last())
    End Sub

    ' Next / Previous as KB_Master.MoveNextOrPrevious calls them, on the link of the page shown,
    ' which the host gets from GetFullLinkFromPhysicalPath (the page's URL) after each navigation.
    <Fact>
    Public Sub NextAndPreviousStepThroughTheContents()
        Dim strLinks As New List(Of String)
        SelectNode("Navigating Content")

        For Each strStep As String In {"NextNode", "NextNode", "PreviousNode"}
            Dim astrShown() As String = mlstPages.Last().Split("|"c)
            strLinks.Add(mobjTree.GetFullLinkFromPhysicalPath("file://" & astrShown(0).Replace("\", "/").Replace(" ", "%20") & astrShown(1)))
            mobjTree.changenodebackcolor()
            mobjTree.setglobalnode()
            mobjTree.callShowInContents(strLinks.Last(), strStep)
        Next

        Assert.Equal({"KBT@kb@KB_Help@kb@Navigating Content", "KBT@kb@KB_Help@kb@Navigating Content@kb@Searching", "KBT@kb@KB_Help@kb@Navigating Content@kb@Searching#options"}, strLinks)
        Assert.Equal({Page("navigating.htm") & "|", Page("searching.htm") & "|", Page("searching.htm") & "|#options", Page("searching.htm") & "|"}, mlstPages)
        Assert.Equal("Searching", Tree.SelectedNode.Text)
    End Sub

    ' The preferences the KB_Master pane passes on: font, background colour, icons.
    <Fact>
    Public Sub FontColorAndImagesChangeTheTree()
        mobjTree.ChangeFont(12, "Arial", True, False)
        mobjTree.ChangeColor(255)
        mobjTree.AssignImages(False)

        Assert.Equal(12, Tree.Font.Size)
        Assert.True(Tree.Font.Bold)
        Assert.Equal(Drawing.Color.Red.ToArgb(), mobjTree.BackColor.ToArgb())
        Assert.Null(Tree.ImageList)

        mobjTree.AssignImages(True)
        Assert.NotNull(Tree.ImageList)
        Assert.Equal(2, Tree.Nodes(1).ImageIndex)
    End Sub

    ' Print > Entire Book of a book not opened yet: its outline is read on the tree's own thread,
    ' and every page of it is sent.
    <Fact>
    Public Sub PrintEntireBookOpensTheBookOnTheTreeThread()
        Dim intThread As Integer
        Tree.SelectedNode = Node("Knowledge Builder Help")
        AddHandler Tree.BeforeExpand, Sub(s, e) intThread = Threading.Thread.CurrentThread.ManagedThreadId
        Click("mnuPrint_EntireBook")

        Assert.Contains(Prints(3), Function(p) p.EndsWith(Page("notfound.htm") & "|" & Page("favnotfound.htm")))
        Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, intThread)
    End Sub

    ' Next before the tree has recorded a node starts from the page shown; Next from a book whose
    ' last heading, the end of the tree, has no page stays on the book.
    <Fact>
    Public Sub NextFromThePageShownWithoutARecordedNodeOrAtTheEnd()
        GetType(KB_TreeView).Assembly.GetType("KB_Tree.Global_Variables").GetField("gsnode").SetValue(Nothing, Nothing)
        Using objAnswerer As New DialogAnswerer()
            mobjTree.callShowInContents(mobjTree.GetFullLinkFromPhysicalPath("file://" & Page("navigating.htm").Replace("\", "/").Replace(" ", "%20")), "NextNode")
            Assert.Empty(objAnswerer.Messages)
        End Using
        Assert.Equal("Searching", Tree.SelectedNode.Text)

        ' Release Notes with an outline of one heading without a page.
        Dim strSet As String = mstrServer & "/Docs/" & SET_NAME
        File.WriteAllText(strSet & "/KB_TOC.xml", File.ReadAllText(strSet & "/KB_TOC.xml").Replace("<Book_File type=""doc"">notes.doc</Book_File>", "<Book_File>Book_RN.xml</Book_File>"))
        File.WriteAllText(strSet & "/Notes/Book_RN.xml", "<Book_Master><Book><Book_File type=""doc"">notes.doc</Book_File></Book><Book_Headings><Heading level=""H1"" type=""none""><HName>Known Issues</HName></Heading></Book_Headings></Book_Master>")
        mobjTree.InitialLoad()
        Tree.Nodes(1).Nodes(3).Expand()
        Tree.SelectedNode = Tree.Nodes(1).Nodes(3).Nodes(0)
        mobjTree.callShowInContents(mobjTree.GetFullLinkFromPhysicalPath("file://" & mlstPages.Last().TrimEnd("|"c).Replace("\", "/").Replace(" ", "%20")), "NextNode")

        Assert.Equal("Release Notes", Tree.SelectedNode.Text)
        Assert.Equal({"Known Issues"}, Texts(Tree.SelectedNode.Nodes))
    End Sub

    ' A bookset's contents as CKbuilder reads them (books and categories from 1): read again by
    ' the same object they come out the same, and a book added afterwards follows the last one.
    <Fact>
    Public Sub BooksetContentsReadAgainAndTakeAnAddedBook()
        Dim objKB As New CKbuilder
        objKB.Location = mstrServer & "\Docs\" & SET_NAME & "\"
        objKB.subLoadKBTOC(1)
        objKB.subLoadKBTOC(1)
        objKB.Books = New CBook With {.Name = "Added"}

        Dim aBooks() As CBook = objKB.Books
        Dim aCats() As CCatinfo = objKB.Categories
        Assert.Equal({"Knowledge Builder Help", "Quick Reference", "Release Notes", "Added"}, Enumerable.Range(1, objKB.NumOfBooks).Select(Function(i) aBooks(i).Name).ToArray())
        Assert.Equal(1, aBooks(1).totalcategories)
        Assert.Equal({"Getting Started", "Reference", "Other Category"}, Enumerable.Range(1, objKB.totalcategories).Select(Function(i) aCats(i).categoryname).ToArray())
    End Sub

    ' With no category in the TOC and no category file, the books fall in "Other Category".
    <Fact>
    Public Sub BooksetWithoutCategoriesGetsOtherCategory()
        Dim strSet As String = mstrServer & "/Docs/" & SET_NAME & "/"
        File.Delete(strSet & "KB_BookCategories.xml")
        Dim objToc As New XmlDocument
        objToc.Load(strSet & "KB_TOC.xml")
        For Each objNode As XmlNode In objToc.SelectNodes("//Book_Category").Cast(Of XmlNode)().ToList()
            objNode.ParentNode.RemoveChild(objNode)
        Next
        objToc.Save(strSet & "KB_TOC.xml")

        Dim objKB As New CKbuilder
        objKB.Location = strSet
        objKB.subLoadKBTOC(1)
        Assert.Equal(1, objKB.totalcategories)
        Assert.Equal("Other Category", CType(objKB.Categories, CCatinfo())(1).categoryname)
    End Sub

    ' A category file that ends with "Other Category" places the books itself; the books of a
    ' category the TOC does not know (first or later) are left out of the categories.
    <Fact>
    Public Sub CategoryFilePlacesTheBooksOfItsCategories()
        File.WriteAllText(mstrServer & "/Docs/" & SET_NAME & "/KB_BookCategories.xml",
            "<BookSet_Categories>" &
            "<Category><CategoryName>Retired</CategoryName><BookAcro>RN</BookAcro></Category>" &
            "<Category><CategoryName>Getting Started</CategoryName><BookAcro>KB_Help</BookAcro><BookAcro>QREF</BookAcro></Category>" &
            "<Category><CategoryName>Archive</CategoryName><BookAcro>RN</BookAcro></Category>" &
            "<Category><CategoryName>Reference</CategoryName><BookAcro>QREF</BookAcro></Category>" &
            "<Category><CategoryName>Other Category</CategoryName><BookAcro>RN</BookAcro></Category>" &
            "</BookSet_Categories>")
        mobjTree.InitialLoad()

        Assert.Equal({"All", "Getting Started", "Reference", "Other Category"}, Texts(Tree.Nodes(1).Nodes))
        Assert.Equal({"Knowledge Builder Help", "Quick Reference"}, Texts(Tree.Nodes(1).Nodes(1).Nodes))
        Assert.Equal({"Quick Reference"}, Texts(Tree.Nodes(1).Nodes(2).Nodes))
        Assert.Equal({"Release Notes"}, Texts(Tree.Nodes(1).Nodes(3).Nodes))
    End Sub
End Class
