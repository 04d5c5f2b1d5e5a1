Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
Imports KB_Favorites
Imports KB_Utilities

' 002 KB_Favorites: the Favorites tab (CKB_Fav) shown in a form, on favourites in a temporary My
' Documents (book "Guide" with its BOOK_Fav1.xml of H1-H3 headings, document book "Spec", link
' "Searching" into the test server's bookset), the client's string table in Client/RC/DotNet.
' Buttons are clicked, the Add dialog and the input box are answered through DialogAnswerer.
Public Class KBFavoritesTests
    Implements IDisposable

    Private ReadOnly mstrDocs As String = NewTempFolder()
    Private ReadOnly mstrServer As String = CopyTestServer()
    Private ReadOnly mobjHost As New Form
    Private mobjFav As CKB_Fav
    Private ReadOnly mcolPages As New List(Of String)
    Private mintUpdates As Integer

    Public Sub New()
        SetInstall(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(KBFavoritesTests).Assembly.Location), "..", "..", "..", "..", "Client")), mstrServer)
        SetMyDocuments(mstrDocs)
        Defaults()
        mobjHost.Show()
    End Sub

    ' The preferences file outlives a test: the defaults, icons shown and favourites in Contents.
    Private Sub Defaults()
        Dim objFavorites As New CFavorites With {.HideIcons = False}
        Dim objContent As New CContent With {.HideFavorites = False}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjHost.Dispose()
        Defaults()
        Directory.Delete(mstrDocs, True)
        Directory.Delete(mstrServer, True)
    End Sub

    Private Function Fav(ByVal vstrFile As String) As String
        Return Path.Combine(mstrDocs, "KB_Favorites", vstrFile.Replace("\"c, "/"c))
    End Function

    ' The three favourites, then the control loaded on them.
    Private Sub LoadFavorites()
        Directory.CreateDirectory(Path.Combine(Fav("g1"), "setup.htm"))
        File.WriteAllText(Path.Combine(Fav("g1"), "setup.htm", "setup.htm"), "<html/>")
        File.WriteAllText(Fav("KB_TOC.xml"), "<KB_Master><KB_Books>" &
            "<Book><Book_Name>Guide</Book_Name><Book_Acro>Fav1</Book_Acro><Book_File>BOOK_Fav1.xml</Book_File></Book>" &
            "<Book><Book_Name>Spec</Book_Name><Book_Acro>Fav2</Book_Acro><Book_File type=""htm"">g1\setup.htm\setup.htm</Book_File></Book>" &
            "<Book><Book_Name>Searching</Book_Name><Book_Acro>Fav3</Book_Acro><Book_File type=""FullLink"">KBT@kb@KB_Help@kb@Navigating Content@kb@Searching</Book_File></Book>" &
            "</KB_Books></KB_Master>")
        File.WriteAllText(Fav("BOOK_Fav1.xml"), "<Book_Master><Book><Book_File type=""htm"">g1\setup.htm\setup.htm</Book_File></Book><Book_Headings>" &
            "<Heading level=""H1"" type=""htm""><HName>Setup</HName><HFile>g1\setup.htm\setup.htm</HFile>" &
            "<Heading level=""H2"" type=""htm""><HName>Install</HName><HFile>g1\setup.htm\setup.htm#step</HFile>" &
            "<Heading level=""H3"" type=""htm""><HName>Check</HName><HFile>g1\setup.htm\setup.htm</HFile></Heading></Heading></Heading>" &
            "<Heading level=""H1"" type=""pdf""><HName>Sheet</HName><HFile>g1\sheet.pdf</HFile></Heading>" &
            "</Book_Headings></Book_Master>")
        NewControl()
    End Sub

    Private Sub NewControl()
        mobjFav = New CKB_Fav
        AddHandler mobjFav.navigatepage, Sub(p, b) mcolPages.Add(p.Replace("\", "/") & "|" & b)
        AddHandler mobjFav.evtUpdateFavorites, Sub(s, e) mintUpdates += 1
        mobjHost.Controls.Add(mobjFav)
        mobjFav.InitialLoad()
    End Sub

    Private Function Tree() As TreeView
        Return CType(mobjFav.Controls.Find("tvfav", True)(0), TreeView)
    End Function

    Private Sub Click(ByVal vstrButton As String)
        CType(mobjFav.Controls.Find(vstrButton, True)(0), Button).PerformClick()
    End Sub

    ' The node at the path of texts, each level expanded on the way.
    Private Function Node(ByVal ParamArray vstrTexts() As String) As TreeNode
        Dim objNodes As TreeNodeCollection = Tree().Nodes
        For Each strText As String In vstrTexts
            Node = objNodes.Cast(Of TreeNode)().Single(Function(n) n.Text = strText)
            Node.Expand()
            objNodes = Node.Nodes
        Next
    End Function

    Private Sub [Select](ByVal ParamArray vstrTexts() As String)
        Tree().SelectedNode = Node(vstrTexts)
    End Sub

    Private Function Texts(ByVal vobjNodes As TreeNodeCollection) As String()
        Return vobjNodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Private Function Xml(ByVal vstrFile As String, ByVal vstrPath As String) As String()
        Dim objDoc As New XmlDocument
        objDoc.Load(Fav(vstrFile))
        Return objDoc.SelectNodes(vstrPath).Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray()
    End Function

    Private Function Page(ByVal vstrFile As String, Optional ByVal vstrBookmark As String = "") As String
        Return vstrFile.Replace("\", "/") & "|" & vstrBookmark
    End Function

    ' A dialog handler that takes the steps in turn, each on the topmost modal form whose type
    ' it names, posted so that the form's own message loop runs it.
    Private Function Steps(ParamArray vobjSteps() As Tuple(Of String, Action(Of Form))) As Func(Of Form, Boolean)
        Dim intNext As Integer = 0
        Return Function(ByVal vobjForm As Form) As Boolean
                   Dim colOpen As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
                   If colOpen.Skip(colOpen.IndexOf(vobjForm) + 1).Any(Function(f) f.Modal) Then Return True
                   If intNext < vobjSteps.Length AndAlso vobjForm.GetType().Name = vobjSteps(intNext).Item1 Then
                       Dim objStep As Action(Of Form) = vobjSteps(intNext).Item2
                       intNext += 1
                       vobjForm.BeginInvoke(New MethodInvoker(Sub() objStep(vobjForm)))
                   End If
                   Return True
               End Function
    End Function

    Private Function [Step](ByVal vstrForm As String, ByVal vobjAction As Action(Of Form)) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(vstrForm, vobjAction)
    End Function

    Private Function Find(Of T As Control)(ByVal vobjForm As Form, ByVal vstrName As String) As T
        Return CType(vobjForm.Controls.Find(vstrName, True)(0), T)
    End Function

    ' Fills the Add dialog: the document, link or copy, the name (Nothing: the source's), where.
    Private Function Fill(ByVal vstrDoc As String, ByVal vbLink As Boolean, ByVal vstrName As String, ByVal vstrWhere As String) As Tuple(Of String, Action(Of Form))
        Return [Step]("frmAddNode", Sub(f)
                                        If vstrDoc IsNot Nothing Then Find(Of TextBox)(f, "txtDocument").Text = vstrDoc
                                        If vbLink Then Find(Of RadioButton)(f, "optLinkToCurLoc").Checked = True
                                        If vstrName IsNot Nothing Then
                                            Find(Of RadioButton)(f, "optRenameDoc").Checked = True
                                            Find(Of TextBox)(f, "txtDocName").Text = vstrName
                                        End If
                                        Find(Of RadioButton)(f, vstrWhere).Checked = True
                                        Find(Of Button)(f, "cmdOK").PerformClick()
                                    End Sub)
    End Function

    ' A key or mouse event on a form or control, as the keyboard or mouse gives it.
    Private Sub Raise(ByVal vobjControl As Control, ByVal vstrEvent As String, ByVal vobjArgs As EventArgs)
        vobjControl.GetType().GetMethod(vstrEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {vobjArgs.GetType()}, Nothing).Invoke(vobjControl, {vobjArgs})
    End Sub

    <Fact>
    Public Sub FirstLoadForANewUserMakesTheFavorites()
        Using objAnswer As New DialogAnswerer
            NewControl()
            Assert.Empty(objAnswer.Messages)
        End Using
        Assert.True(File.Exists(Fav("KB_TOC.xml")))
        Assert.Equal(Fav("") & "/", New CFavorites().Location.Replace("\", "/"))
        Assert.Equal(0, Tree().Nodes.Count)
        Assert.False(mobjFav.Controls.Find("cmdDelete", True)(0).Enabled)
    End Sub

    ' Books come with a placeholder that expanding replaces by the book's headings, H1 to H3.
    <Fact>
    Public Sub LoadsTheBooksAndExpandsThemLazily()
        LoadFavorites()
        Assert.Equal({"Guide", "Spec", "Searching"}, Texts(Tree().Nodes))
        Assert.Equal({"Loading"}, Texts(Tree().Nodes(0).Nodes))
        Assert.Equal(0, Tree().Nodes(1).Nodes.Count)
        Assert.Equal({"Setup", "Sheet"}, Texts(Node("Guide").Nodes))
        Assert.Equal({"Check"}, Texts(Node("Guide", "Setup", "Install").Nodes))
        Assert.Equal(0, Node("Guide", "Setup", "Install", "Check").Nodes.Count)
        Assert.Same(Tree().Nodes(0), Tree().SelectedNode)
    End Sub

    ' A book opens the document of its book XML, a heading its file with the bookmark apart, a
    ' link its target on the server (a Word document once 003 finds Word), a missing file the
    ' "Favorites Link Not Found" page.
    <Fact>
    Public Sub OpeningAFavoriteNavigatesToItsPage()
        LoadFavorites()
        Assert.True(New CFavOCXRepository().AddNodeToFav("KBT@kb@RN"))
        mobjFav.RefreshTree()
        mcolPages.Clear()
        Dim strSetup As String = Fav("g1\setup.htm\setup.htm")
        Dim strHelp As String = Path.Combine(mstrServer, "Docs", "Knowledge Builder Tools", "KB_Help") & "\"
        [Select]("Spec")
        [Select]("Guide")
        [Select]("Guide", "Setup", "Install")
        [Select]("Searching")
        [Select]("Guide", "Sheet")
        [Select]("RN")
        Assert.Equal({Page(strSetup), Page(strSetup), Page(strSetup, "#step"), Page(strHelp & "searching.htm"), Page(strHelp & "favnotfound.htm"),
                      Page(Path.Combine(mstrServer, "Docs", "Knowledge Builder Tools", "Notes") & "\notes.doc")}, mcolPages.ToArray())
    End Sub
    ' Browse, copy into the favourites folder (through 008), add at the root, with a keyword
    ' typed and Enter pressed: the book, its title and keyword in the favourites' search index.
    <Fact>
    Public Sub AddCopiesABrowsedDocumentToTheRootWithItsKeywords()
        LoadFavorites()
        Dim strDoc As String = Path.Combine(NewTempFolder(), "notes.htm")
        File.WriteAllText(strDoc, "<html/>")
        Dim intKeywords As Integer
        AddHandler mobjFav.evtKeyWordsAdded, Sub(o, e) intKeywords += 1
        Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps(
                [Step]("frmAddNode", Sub(f) Find(Of Button)(f, "cmdBrowse").PerformClick()),
                [Step]("DialogForm", Sub(f) AnswerFileDialog(f, strDoc)),
                [Step]("frmAddNode", Sub(f)
                                         Find(Of TextBox)(f, "txtKeyWord").Text = "alpha"
                                         Raise(Find(Of TextBox)(f, "txtKeyWord"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                     End Sub),
                Fill(Nothing, False, Nothing, "optRootOfFav")))
            Click("cmdAdd")
        End Using
        Assert.Equal({"Guide", "Spec", "Searching", "notes htm"}, Texts(Tree().Nodes))
        Assert.Same(Tree().Nodes(3), Tree().SelectedNode)
        Dim strFile As String = Xml("KB_TOC.xml", "//Book[Book_Acro='Fav4']/Book_File")(0)
        Assert.Matches("^[0-9a-f-]{36}\\notes.htm\\notes.htm$", strFile)
        Assert.True(File.Exists(Fav(strFile)))
        Assert.Equal({"notes htm"}, Xml("Search_Words\KB_Titles.xml", "//FT[@L='Fav4']/@T"))
        Assert.Equal({strFile}, Xml("Search_Words\A\AL.xml", "//SrchItem[@word='alpha']/ItemNode"))
        Assert.Equal(1, intKeywords)
        Assert.Equal(1, mintUpdates)
    End Sub

    ' A link added within the selected heading becomes its last child, one beside a heading its
    ' last sibling; opening it opens the linked file where it is.
    <Fact>
    Public Sub AddLinksADocumentWithinOrBesideTheSelection()
        LoadFavorites()
        Dim strDoc As String = Path.Combine(NewTempFolder(), "extra.pdf")
        File.WriteAllText(strDoc, "%PDF")
        [Select]("Guide", "Setup")
        Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps(Fill(strDoc, True, "Extra", "optWithinCurSel")))
            Click("cmdAdd")
        End Using
        [Select]("Guide", "Sheet")
        Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps(Fill(strDoc, True, "Other", "optAtSameLevel")))
            Click("cmdAdd")
        End Using
        Assert.Equal({"Guide", "Spec", "Searching"}, Texts(Tree().Nodes))
        Assert.Equal({"Setup", "Sheet", "Other"}, Texts(Node("Guide").Nodes))
        Assert.Equal({"Install", "Extra"}, Texts(Node("Guide", "Setup").Nodes))
        Assert.Equal({strDoc}, Xml("BOOK_Fav1.xml", "//Heading[HName='Setup']/Heading[HName='Extra']/HFile"))
        mcolPages.Clear()
        [Select]("Guide", "Setup", "Extra")
        Assert.Equal({Page(strDoc)}, mcolPages)
    End Sub

    ' Refused with their messages, the dialog staying open: a name with ".", a name that a
    ' sibling or, within the selection, a child has, a missing document, a book XML browsed; Escape then cancels.
    ' At the root from a heading, a book's name is refused as well.
    <Fact>
    Public Sub AddRefusesBadNamesAndDuplicates()
        LoadFavorites()
        Dim strDoc As String = Path.Combine(NewTempFolder(), "a.txt")
        File.WriteAllText(strDoc, "a")
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(strDoc), "BOOK_x.xml"), "<a/>")
        [Select]("Guide")
        Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps(
                Fill(strDoc, True, "a.b", "optRootOfFav"),
                Fill(strDoc, True, "Searching", "optAtSameLevel"),
                Fill(strDoc, True, "Sheet", "optWithinCurSel"),
                Fill(strDoc & "x", True, "New", "optRootOfFav"),
                [Step]("frmAddNode", Sub(f) Find(Of Button)(f, "cmdBrowse").PerformClick()),
                [Step]("DialogForm", Sub(f) AnswerFileDialog(f, Path.Combine(Path.GetDirectoryName(strDoc), "BOOK_x.xml"))),
                [Step]("frmAddNode", Sub(f) Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Escape)))))
            Click("cmdAdd")
            Assert.Equal(5, objAnswer.Messages.Count)
            Assert.Contains("The name cannot contain the character "".""", objAnswer.Messages(0))
            Assert.Contains("A favorite with this name already exists", objAnswer.Messages(1))
            Assert.Contains("A favorite with this name already exists", objAnswer.Messages(2))
            Assert.Contains("does not exist", objAnswer.Messages(3))
            Assert.Contains("Book files (BOOK_*.xml) cannot be added", objAnswer.Messages(4))
        End Using
        [Select]("Guide", "Sheet")
        Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps(
                Fill(strDoc, True, "Spec", "optRootOfFav"),
                [Step]("frmAddNode", Sub(f) Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Escape)))))
            Click("cmdAdd")
            Assert.Contains("A favorite with this name already exists", objAnswer.Messages.Single())
        End Using
        Assert.Equal({"Guide", "Spec", "Searching"}, Texts(Tree().Nodes))
        Assert.Equal(3, Xml("KB_TOC.xml", "//Book").Length)
    End Sub

    ' The input box gives the new name: a sibling's name is refused, another one renames the
    ' node, its entry in the book XML and its search title.
    <Fact>
    Public Sub RenameRefusesASiblingsNameAndRenames()
        LoadFavorites()
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Fav("Search_Words")).FullName, "KB_Titles.xml"), "<FileTitlesLink><FT F=""g1\sheet.pdf"" T=""Sheet"" L=""Fav1@kb@Sheet""/></FileTitlesLink>")
        [Select]("Guide", "Sheet")
        For Each strName As String In {"Setup", "Data"}
            Using objAnswer As New DialogAnswerer(DialogResult.OK, Steps([Step]("Form", Sub(f)
                                                                                             f.Controls.OfType(Of TextBox)().Single().Text = strName
                                                                                             f.DialogResult = DialogResult.OK
                                                                                         End Sub)))
                Click("cmdRename")
                Assert.Equal(If(strName = "Setup", 1, 0), objAnswer.Messages.Count)
            End Using
        Next
        Assert.Equal({"Setup", "Data"}, Texts(Node("Guide").Nodes))
        Assert.Equal({"Setup", "Data"}, Xml("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading/HName"))
        Assert.Equal({"Fav1@kb@Data"}, Xml("Search_Words\KB_Titles.xml", "//FT[@T='Data']/@L"))
        Assert.Equal(1, mintUpdates)
    End Sub

    ' Delete asks first: No keeps the favourite, Yes removes it and opens the next one.
    <Fact>
    Public Sub DeleteAsksAndRemoves()
        LoadFavorites()
        [Select]("Spec")
        Using objAnswer As New DialogAnswerer(DialogResult.No)
            Click("cmdDelete")
            Assert.Equal({"Delete the selected favorite?"}, objAnswer.Messages)
        End Using
        Assert.Equal(3, Tree().Nodes.Count)
        Using objAnswer As New DialogAnswerer(DialogResult.Yes)
            Click("cmdDelete")
        End Using
        Assert.Equal({"Guide", "Searching"}, Texts(Tree().Nodes))
        Assert.Equal({"Guide", "Searching"}, Xml("KB_TOC.xml", "//Book_Name"))
        Assert.Equal(2, mintUpdates)
    End Sub

    ' Move up and down swap the node with its sibling, in the tree and in the files.
    <Fact>
    Public Sub MoveUpAndDownSwapSiblings()
        LoadFavorites()
        [Select]("Spec")
        Click("cmdMoveUp")
        Assert.Equal({"Spec", "Guide", "Searching"}, Texts(Tree().Nodes))
        Assert.Equal({"Spec", "Guide", "Searching"}, Xml("KB_TOC.xml", "//Book_Name"))
        [Select]("Guide", "Setup")
        Click("cmdMoveDown")
        Assert.Equal({"Sheet", "Setup"}, Texts(Node("Guide").Nodes))
        Assert.Equal({"Sheet", "Setup"}, Xml("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading/HName"))
        Assert.Equal("Setup", Tree().SelectedNode.Text)
        Assert.Equal(2, mintUpdates)
    End Sub

    ' The moved node stays selected, so a second move needs no new click on it.
    <Fact>
    Public Sub MoveUpTwiceKeepsTheSelection()
        LoadFavorites()
        [Select]("Searching")
        Click("cmdMoveUp")
        Click("cmdMoveUp")
        Assert.Equal({"Searching", "Guide", "Spec"}, Xml("KB_TOC.xml", "//Book_Name"))
        Assert.Same(Tree().Nodes(0), Tree().SelectedNode)
    End Sub

    ' At KB_Master's size and after its font change, the organize buttons keep their designed
    ' places in their frames, below the captions.
    <Fact>
    Public Sub OrganizeButtonsKeepTheirPlacesInTheFrames()
        NewControl()
        mobjFav.Size = New Drawing.Size(302, 608)
        mobjFav.ChangeFont(8, "Arial", False, False)
        Assert.Equal({40, 64, 88, 16, 36, 36, 68, 68}, {"cmdAdd", "cmdDelete", "cmdRename", "frmNavigate", "cmdPromote", "cmdDemote", "cmdMoveUp", "cmdMoveDown"}.Select(Function(s) mobjFav.Controls.Find(s, True)(0).Top))
    End Sub

    ' Promote moves a heading with its children one level up, after its parent's siblings;
    ' demote puts it back under its previous sibling, selected.
    <Fact>
    Public Sub PromoteAndDemoteChangeTheLevel()
        LoadFavorites()
        [Select]("Guide", "Setup", "Install", "Check")
        [Select]("Guide", "Setup", "Install")
        Click("cmdPromote")
        Assert.Equal({"Setup", "Sheet", "Install"}, Texts(Node("Guide").Nodes))
        Assert.Equal("H2", Node("Guide", "Install", "Check").Tag.Level)
        Assert.Equal({"Install"}, Xml("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading[@level='H1'][3]/HName"))
        Click("cmdDemote")
        Assert.Equal({"Setup", "Sheet"}, Texts(Node("Guide").Nodes))
        Assert.Equal({"Install"}, Texts(Node("Guide", "Sheet").Nodes))
        Assert.Equal("Install", Tree().SelectedNode.Text)
        Assert.Equal({"Check"}, Xml("BOOK_Fav1.xml", "//Heading[HName='Sheet']/Heading[@level='H2']/Heading[@level='H3']/HName"))
        Assert.Equal(2, mintUpdates)
    End Sub

    ' The reference link of a heading goes to the clipboard; Help opens the favourites' help page.
    <Fact>
    Public Sub CopyReferenceLinkAndHelp()
        LoadFavorites()
        [Select]("Guide", "Setup", "Install")
        mobjFav.mnuCopyReferenceLink_Click(Nothing, EventArgs.Empty)
        Assert.Equal("Fav1@kb@Setup@kb@Install", Clipboard.GetText())
        mcolPages.Clear()
        mobjFav.mnuHelp_Popup(Nothing, EventArgs.Empty)
        Assert.Equal({Page(Path.Combine(mstrServer, "Docs", "Knowledge Builder Tools", "KB_Help") & "\favorites.htm")}, mcolPages)
    End Sub

    ' ExpandTree finds a favourite by its link and opens it; one not in the favourites is
    ' reported. Levels work as before afterwards.
    <Fact>
    Public Sub ExpandTreeLocatesAFavorite()
        LoadFavorites()
        Using objAnswer As New DialogAnswerer
            mobjFav.ExpandTree("Fav1@kb@Setup@kb@Install")
            Assert.Equal("Install", Tree().SelectedNode.Text)
            Assert.Equal(Page(Fav("g1\setup.htm\setup.htm"), "#step"), mcolPages.Last())
            Assert.Equal("H2", mobjFav.GetNodeLevel())
            mobjFav.ExpandTree("Fav2")
            Assert.Equal("Spec", Tree().SelectedNode.Text)
            mobjFav.ExpandTree("Fav1@kb@Nothing")
            Assert.Equal({"This topic does not appear in your favorites."}, objAnswer.Messages)
        End Using
    End Sub

    ' A favourite added elsewhere (007 Add to Favorites) shows after RefreshTree.
    <Fact>
    Public Sub RefreshTreeShowsFavoritesAddedElsewhere()
        LoadFavorites()
        Assert.True(New CFavOCXRepository().AddNodeToFav("KBT@kb@KB_Help@kb@Glossary"))
        mobjFav.RefreshTree()
        Assert.Equal({"Guide", "Spec", "Searching", "Glossary"}, Texts(Tree().Nodes))
    End Sub

    ' Icons off is saved and applies at the next load; font and colour apply to the control.
    <Fact>
    Public Sub IconsFontAndColor()
        LoadFavorites()
        Assert.NotNull(Tree().ImageList)
        mobjFav.ShowIcons = False
        Assert.True(New CFavorites().HideIcons)
        NewControl()
        Assert.False(mobjFav.ShowIcons)
        Assert.Null(Tree().ImageList)
        mobjFav.ChangeFont(12, "Verdana", True, False)
        Assert.Equal(12, Tree().Font.Size)
        Assert.True(mobjFav.Controls.Find("cmdAdd", True)(0).Font.Bold)
        mobjFav.ChangeColor(&HFF)
        Assert.Equal(Drawing.Color.Red.ToArgb(), mobjFav.BackColor.ToArgb())
    End Sub

    ' Moving the mouse over the tree reads the cursor through user32's GetCursorPos, which the
    ' part's KB_Favorites.dll.config maps to the native stand-in; a failure would show a message.
    <Fact>
    Public Sub MouseMoveReadsTheCursorPosition()
        LoadFavorites()
        Using objAnswer As New DialogAnswerer
            Raise(Tree(), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
            Assert.Empty(objAnswer.Messages)
        End Using
    End Sub

    ' The properties page stores its two settings through KB_Utilities and reads them back;
    ' favourites not shown in Contents are hidden there, and ticking the box shows them.
    <Fact>
    Public Sub PropertiesPageSettingsRoundTrip()
        NewControl()    ' the tab first, as in its host: it loads the string table the page reads
        Dim objPage As New KB_FAV_Properties
        objPage.ShowIcons = False
        objPage.ShowInContentView = False
        objPage.SaveProperties()
        Assert.True(New CFavorites().HideIcons)
        Assert.True(New CContent().HideFavorites)
        objPage = New KB_FAV_Properties
        objPage.InitialLoad()
        Assert.False(objPage.ShowIcons)
        Assert.False(objPage.ShowInContentView)
        objPage.ShowInContentView = True
        GetType(KB_FAV_Properties).GetMethod("chkShowFav_CheckStateChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objPage, {Nothing, EventArgs.Empty})
        Assert.False(New CContent().HideFavorites)
        Assert.Equal("Show &icons", objPage.Controls.Find("chkShowIcons", True)(0).Text)
    End Sub

    ' An object passed on as the pointer value of its GCHandle comes back as itself.
    <Fact>
    Public Sub GetObjectFromPtrGivesTheObject()
        Dim objBook As New CBook
        Dim objHandle As GCHandle = GCHandle.Alloc(objBook)
        Using objAnswer As New DialogAnswerer
            Assert.Same(objBook, GetType(CBook).Assembly.GetType("KB_Favorites.KBFav_General").GetMethod("GetObjectFromPtr").Invoke(Nothing, {GCHandle.ToIntPtr(objHandle).ToInt32()}))
        End Using
        objHandle.Free()
    End Sub

    ' Answers the open-file dialog with vstrFile, as typed into its name box.
    Private Sub AnswerFileDialog(ByVal vobjForm As Form, ByVal vstrFile As String)
        Dim objDialog As Object = vobjForm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(vobjForm)
        CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objDialog), ComboBox).Text = vstrFile
        CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objDialog), Button).PerformClick()
    End Sub
End Class
