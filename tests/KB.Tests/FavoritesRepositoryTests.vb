Imports System.Xml
Imports Microsoft.Win32
Imports KB_Utilities

' 012 KB_Utilities part 2: the favourites repository, on favourites the tests make in a temporary
' My Documents, with links into a one-book server bookset "Help Set" (acronym KBT).
Public Class FavoritesRepositoryTests
    Implements IDisposable

    ''' <summary>
    ''' These fields are created per test instance, so every test starts with empty folders, and
    ''' Dispose removes both.
    ''' </summary>
    Private ReadOnly mstrDocs As String = NewTempFolder()
    Private ReadOnly mstrServer As String = NewTempFolder()
    Private ReadOnly mobjRepository As New CFavOCXRepository

    ''' <summary>
    ''' Builds a one-book server bookset and an empty favourites set before each test.
    ''' </summary>
    Public Sub New()
        Dim strSet As String = Path.Combine(mstrServer, "Docs", "Help Set")
        ' Personal under Shell Folders is the per-user My Documents location, so favourites are
        ' created inside mstrDocs.
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            objKey.SetValue("Personal", mstrDocs)
        End Using
        TestRegistry.SetInstall(mstrServer, mstrServer)
        Directory.CreateDirectory(Path.Combine(strSet, "Help"))
        ' The selection list names Help Set, which is the folder built under Docs.
        File.WriteAllText(Path.Combine(mstrServer, "Docs", "KB_Selection.xml"), "<KB_Selection_List><KBs><KB><KB_Name>Help Set</KB_Name></KB></KBs></KB_Selection_List>")
        ' KB_ID gives the bookset the acronym KBT. The book is reached by the acronym KB_Help and
        ' lives in the Help folder with its headings in BOOK_Help.xml.
        File.WriteAllText(Path.Combine(strSet, "KB_TOC.xml"), "<KB_Master><KB><KB_ID>KBT</KB_ID></KB><KB_Books><Book><Book_Name>Help</Book_Name><Book_Acro>KB_Help</Book_Acro>" &
            "<Book_Folder>Help</Book_Folder><Book_File>BOOK_Help.xml</Book_File></Book></KB_Books></KB_Master>")
        ' The first heading has a file and a bookmark. The second has neither, and its markup
        ' "&amp;amp;" parses to the text "Trouble &amp; Fixes", which the lookup at "Trouble &
        ' Fixes" must match.
        File.WriteAllText(Path.Combine(strSet, "Help", "BOOK_Help.xml"), "<Book_Master><Book><Book_Path>Help Set\Help</Book_Path><Book_File type=""htm"">index.htm</Book_File></Book><Book_Headings>" &
            "<Heading level=""H1"" type=""htm"" BookMark=""#top""><HName>Navigating Content</HName><HFile>nav.htm</HFile></Heading>" &
            "<Heading level=""H1"" type=""none""><HName>Trouble &amp;amp; Fixes</HName></Heading></Book_Headings></Book_Master>")
        ' AddNewUser creates the favourites files; the first test expects a KB_TOC.xml with no
        ' books in it.
        Assert.True(mobjRepository.AddNewUser())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mstrDocs, True)
        Directory.Delete(mstrServer, True)
    End Sub

    Private Function Fav(ByVal vstrFile As String) As String
        Return Path.Combine(mstrDocs, "KB_Favorites", vstrFile)
    End Function

    Private Function Xml(ByVal vstrFile As String) As XmlDocument
        Xml = New XmlDocument
        ' The function's own name serves as its return variable, so the loaded document is what is
        ' returned.
        Xml.Load(Fav(vstrFile))
    End Function

    Private Function Texts(ByVal vstrFile As String, ByVal vstrPath As String) As String()
        ' Returns the InnerText of every match in document order, so the comparisons also check
        ' ordering.
        Return Xml(vstrFile).SelectNodes(vstrPath).Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray()
    End Function

    ' addTo 3 and 2 at a book add books, 2 at a heading a sibling, 1 a child (a document book
    ' first gets its own book XML); the new entry is always last; nothing below H3.
    <Fact>
    Public Sub AddAtEachLevelPutsTheNewEntryLast()
        Assert.Equal(New String() {}, Texts("KB_TOC.xml", "//Book"))
        ' A blank parent at level 3 adds a top-level book. Alpha becomes Fav1 and Beta, added
        ' next, becomes Fav2.
        Assert.True(mobjRepository.AddBookFileToFav(" ", "g1\a.pdf", "Alpha", 3))
        Assert.True(mobjRepository.AddBookFileToFav("Fav1", "g2\b.htm\b.htm", "Beta", 2))
        Assert.Equal(New String() {"Alpha", "Beta"}, Texts("KB_TOC.xml", "/KB_Master/KB_Books/Book/Book_Name"))
        ' An htm book keeps its file in the TOC as a Book_File typed by extension.
        Assert.Equal(New String() {"g2\b.htm\b.htm"}, Texts("KB_TOC.xml", "//Book[Book_Acro='Fav2']/Book_File[@type='htm']"))

        ' Level 1 at a book adds an H1. This is Fav1's first heading, so Fav1 gets BOOK_Fav1.xml.
        Assert.True(mobjRepository.AddBookFileToFav("Fav1", "C:\x\one.doc", "One", 1))
        ' A path joins names with @kb@. Level 2 at heading One adds the sibling H1 Two after it.
        Assert.True(mobjRepository.AddBookFileToFav("Fav1@kb@One", "two.txt", "Two", 2))
        Assert.True(mobjRepository.AddBookFileToFav("Fav1@kb@Two", "h2.txt", "Deep", 1))
        ' Deep is an H2 under Two and Deeper an H3 under Deep.
        Assert.True(mobjRepository.AddBookFileToFav("Fav1@kb@Two@kb@Deep", "h3.txt", "Deeper", 1))
        ' A child of the H3 would be an H4, so the add is refused.
        Assert.False(mobjRepository.AddBookFileToFav("Fav1@kb@Two@kb@Deep@kb@Deeper", "h4.txt", "Too deep", 1))
        ' No book has the acronym Fav9.
        Assert.False(mobjRepository.AddBookFileToFav("Fav9", "x.txt", "Nowhere", 1))

        ' A Book_File without a type attribute names the book's own XML.
        Assert.Equal(New String() {"BOOK_Fav1.xml"}, Texts("KB_TOC.xml", "//Book[Book_Acro='Fav1']/Book_File[not(@type)]"))
        ' The document the book pointed to moves into its book XML, typed pdf from its extension.
        Assert.Equal(New String() {"g1\a.pdf"}, Texts("BOOK_Fav1.xml", "/Book_Master/Book/Book_File[@type='pdf']"))
        Assert.Equal(New String() {"One", "Two"}, Texts("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading [@level = 'H1']/HName"))
        Assert.Equal(New String() {"Deeper"}, Texts("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading [@level = 'H1' and HName='Two']/Heading [@level = 'H2' and HName='Deep']/Heading [@level = 'H3']/HName"))
    End Sub

    ' Rename keeps the escaped name; moves stop at the edges; delete takes the subtree (and a
    ' book's XML with it).
    <Fact>
    Public Sub RenameMoveAndDelete()
        ' A, B and C become Fav1, Fav2 and Fav3. Fav2 then gets the H1 x, an H2 x2 under x, and
        ' the H1 y after x.
        mobjRepository.AddBookFileToFav(" ", "a.pdf", "A", 3)
        mobjRepository.AddBookFileToFav(" ", "b.pdf", "B", 3)
        mobjRepository.AddBookFileToFav(" ", "c.pdf", "C", 3)
        mobjRepository.AddBookFileToFav("Fav2", "x.pdf", "x", 1)
        mobjRepository.AddBookFileToFav("Fav2@kb@x", "x2.pdf", "x2", 1)
        mobjRepository.AddBookFileToFav("Fav2@kb@x", "y.pdf", "y", 2)
        Dim objNodes As New CFavOCXNodes

        ' The first book cannot move up, the last book cannot move down, and the first H1 cannot
        ' move up.
        Assert.False(objNodes.moveUPKBNode("Fav1"))
        Assert.False(objNodes.moveDownKBNode("Fav3"))
        Assert.False(objNodes.moveUPKBNode("Fav2@kb@x"))
        ' x moves below y and takes x2 with it, as the later delete of x shows.
        Assert.True(objNodes.moveDownKBNode("Fav2@kb@x"))
        Assert.True(objNodes.moveUPKBNode("Fav3"))
        ' Acronyms travel with their books and are not renumbered when books change places.
        Assert.Equal(New String() {"Fav1", "Fav3", "Fav2"}, Texts("KB_TOC.xml", "//Book_Acro"))
        Assert.Equal(New String() {"y", "x"}, Texts("BOOK_Fav2.xml", "//Heading[@level='H1']/HName"))

        ' InnerText reads back the literal "&amp;", so the name is stored escaped once more.
        Assert.True(mobjRepository.RenameNode("Fav2@kb@y", "Why &amp; not"))
        ' Renaming a book by its acronym changes only Book_Name.
        Assert.True(mobjRepository.RenameNode("Fav1", "Aa"))
        Assert.Equal(New String() {"Why &amp; not", "x"}, Texts("BOOK_Fav2.xml", "//Heading[@level='H1']/HName"))
        Assert.Equal("Aa", Texts("KB_TOC.xml", "//Book_Name")(0))

        ' Deleting x also removes its child x2.
        Assert.True(mobjRepository.DeleteNode("Fav2@kb@x"))
        Assert.Equal(New String() {"Why &amp; not"}, Texts("BOOK_Fav2.xml", "//HName"))
        Assert.True(mobjRepository.DeleteNode("Fav2"))
        ' Deleting a book also deletes its book XML.
        Assert.False(File.Exists(Fav("BOOK_Fav2.xml")))
        ' Fav2 is gone, so a second delete finds nothing.
        Assert.False(mobjRepository.DeleteNode("Fav2"))
        ' The remaining acronyms keep their numbers, leaving a gap at Fav2.
        Assert.Equal(New String() {"Fav1", "Fav3"}, Texts("KB_TOC.xml", "//Book_Acro"))
    End Sub

    ' An H1 promoted becomes the last book, its H2/H3 its H1/H2; that book demoted becomes the
    ' last H1 of the book before it again. Headings move within the book; limits give False.
    <Fact>
    Public Sub PromoteAndDemoteCarryDescendants()
        ' Fav1 (A) gets the H1 Spec, with the H2 Setup and the H3 Step under it, and then the H1
        ' Other after Spec.
        mobjRepository.AddBookFileToFav(" ", "a.pdf", "A", 3)
        mobjRepository.AddBookFileToFav("Fav1", "spec.pdf", "Spec", 1)
        mobjRepository.AddBookFileToFav("Fav1@kb@Spec", "setup.htm", "Setup", 1)
        mobjRepository.AddBookFileToFav("Fav1@kb@Spec@kb@Setup", "step.htm", "Step", 1)
        mobjRepository.AddBookFileToFav("Fav1@kb@Spec", "other.pdf", "Other", 2)
        Dim objPromote As New CFavOCXPromoteNode
        Dim objDemote As New CFavOCXDemoteNode

        ' A book has no level above it to be promoted to.
        Assert.False(objPromote.PromoteKBNode("Fav1"))
        ' Spec becomes book Fav2, placed after A.
        Assert.True(objPromote.PromoteKBNode("Fav1@kb@Spec"))
        Assert.Equal(New String() {"A", "Spec"}, Texts("KB_TOC.xml", "//Book_Name"))
        ' Fav2 has headings, so it gets BOOK_Fav2.xml, and Spec's pdf becomes that book's typed
        ' file.
        Assert.Equal(New String() {"BOOK_Fav2.xml"}, Texts("KB_TOC.xml", "//Book[Book_Acro='Fav2']/Book_File[not(@type)]"))
        Assert.Equal(New String() {"spec.pdf"}, Texts("BOOK_Fav2.xml", "/Book_Master/Book/Book_File[@type='pdf']"))
        Assert.Equal(New String() {"Step"}, Texts("BOOK_Fav2.xml", "/Book_Master/Book_Headings/Heading[@level='H1' and HName='Setup']/Heading[@level='H2']/HName"))
        ' Other stays behind as the only heading in Fav1.
        Assert.Equal(New String() {"Other"}, Texts("BOOK_Fav1.xml", "//HName"))

        ' Fav2 goes back under Fav1 after Other. The TOC drops it and its book XML is deleted.
        Assert.True(objDemote.DemoteKBNode("Fav2"))
        Assert.Equal(New String() {"Fav1"}, Texts("KB_TOC.xml", "//Book_Acro"))
        Assert.False(File.Exists(Fav("BOOK_Fav2.xml")))
        Assert.Equal(New String() {"Other", "Spec"}, Texts("BOOK_Fav1.xml", "/Book_Master/Book_Headings/Heading[@level='H1']/HName"))
        ' The book's own file becomes the heading's HFile, keeping its pdf type.
        Assert.Equal(New String() {"spec.pdf"}, Texts("BOOK_Fav1.xml", "//Heading[HName='Spec'][@type='pdf']/HFile"))
        Assert.Equal(New String() {"Step"}, Texts("BOOK_Fav1.xml", "//Heading[@level='H1' and HName='Spec']/Heading[@level='H2' and HName='Setup']/Heading[@level='H3']/HName"))

        ' The expectations are False for both H1s and for the only remaining book.
        Assert.False(objDemote.DemoteKBNode("Fav1@kb@Spec"))
        Assert.False(objDemote.DemoteKBNode("Fav1@kb@Other"))
        Assert.False(objDemote.DemoteKBNode("Fav1"))
        ' The H3 Step becomes an H2 placed after Setup under Spec.
        Assert.True(objPromote.PromoteKBNode("Fav1@kb@Spec@kb@Setup@kb@Step"))
        Assert.Equal(New String() {"Setup", "Step"}, Texts("BOOK_Fav1.xml", "//Heading[HName='Spec']/Heading[@level='H2']/HName"))

        ' A document book before the demoted one gets its own book XML.
        mobjRepository.AddBookFileToFav(" ", "d1.pdf", "D1", 3)
        ' With only Fav1 left, D1 takes Fav2 and D2 takes Fav3, as the demote and the file read
        ' below rely on.
        mobjRepository.AddBookFileToFav(" ", "d2.doc", "D2", 3)
        Assert.True(objDemote.DemoteKBNode("Fav3"))
        ' D2 becomes the last H1 of the pdf book D1 (Fav2), which now gets BOOK_Fav2.xml; D2's
        ' file keeps its doc type.
        Assert.Equal(New String() {"d2.doc"}, Texts("BOOK_Fav2.xml", "/Book_Master/Book_Headings/Heading[@level='H1' and @type='doc' and HName='D2']/HFile"))
    End Sub

    ' Server links by acronym or name, with the heading's BookMark; a heading without a file
    ' takes its book's; favourites' documents and FullLinks; "" when a part is unknown. The
    ' acronym maps back to the bookset name (inverse of replaceWithAcro).
    <Fact>
    Public Sub CompleteFilePathResolvesServerAndFavoriteLinks()
        ' Built with backslashes, so the expected paths use "\" as the resolved paths do.
        Dim strHelp As String = mstrServer & "\Docs\Help Set\Help\"
        ' KBT maps to Help Set, and the heading's HFile gets its BookMark appended.
        Assert.Equal(strHelp & "nav.htm#top", mobjRepository.GetCompleteFilePath("KBT@kb@KB_Help@kb@Navigating Content"))
        Assert.Equal(strHelp & "nav.htm#top", mobjRepository.GetCompleteFilePath("Help Set@kb@KB_Help@kb@Navigating Content"))
        ' This heading has no HFile, so the book's index.htm is used, with no bookmark.
        Assert.Equal(strHelp & "index.htm", mobjRepository.GetCompleteFilePath("KBT@kb@KB_Help@kb@Trouble & Fixes"))

        mobjRepository.AddBookFileToFav(" ", "g\a.pdf", "Doc", 3)
        ' A server heading added as a favourite becomes book Fav2, whose file is typed FullLink
        ' and whose name is the heading's.
        Assert.True(mobjRepository.AddNodeToFav("Help Set@kb@KB_Help@kb@Navigating Content"))
        Assert.Equal(New String() {"Navigating Content"}, Texts("KB_TOC.xml", "//Book[Book_File/@type='FullLink']/Book_Name"))
        ' Favourite documents resolve against the favourites Location, which the expectation joins
        ' with no separator.
        Assert.Equal(New CFavorites().Location & "g\a.pdf", mobjRepository.GetCompleteFilePath("Fav1"))
        ' A leading "My Favorites@kb@" is accepted before a favourite's acronym.
        Assert.Equal(New CFavorites().Location & "g\a.pdf", mobjRepository.GetCompleteFilePath("My Favorites@kb@Fav1"))
        ' The FullLink favourite resolves to the same server path as the heading it was added
        ' from.
        Assert.Equal(strHelp & "nav.htm#top", mobjRepository.GetCompleteFilePath("Fav2"))

        ' The links tried are an unknown heading, an unknown bookset, an unknown book, an unknown
        ' favourite heading, an unknown acronym and an empty link.
        For Each strLink As String In New String() {"KBT@kb@KB_Help@kb@Nope", "Nope@kb@KB_Help", "KBT@kb@Nope", "Fav1@kb@Nope", "Fav9", ""}
            Assert.Equal("", mobjRepository.GetCompleteFilePath(strLink))
        Next

        ' replaceWithAcro swaps the bookset name for its KB_ID.
        Dim strAcroLink As String = New CKBContentRepositories().replaceWithAcro("Help Set@kb@KB_Help@kb@X")
        Assert.Equal("KBT@kb@KB_Help@kb@X", strAcroLink)
        Assert.Equal("Help Set@kb@KB_Help@kb@X", mobjRepository.checkAndReplaceAcroWithBookSet(strAcroLink))
        ' A favourites link has no bookset acronym and is returned unchanged.
        Assert.Equal("Fav1@kb@X", mobjRepository.checkAndReplaceAcroWithBookSet("Fav1@kb@X"))
    End Sub

    ' Keywords and titles land in the indexer's shapes under <Favorites>\Search_Words\; titles
    ' follow a node's new acro (and below it) and a rename.
    <Fact>
    Public Sub SearchWordsFollowTheIndexerShapes()
        Dim objWords As New cFavSearchWords
        ' The blank entry and the Nothing entry add no keyword.
        objWords.AddFavSearchWords(New String() {"Valve", "7up", " ", Nothing}, "g\a.pdf")
        ' b.htm is given Valve in two calls.
        objWords.AddFavSearchWords(New String() {"Valve", Nothing}, "g\b.htm")
        objWords.AddFavSearchWords(New String() {"Valve"}, "g\b.htm")

        ' The path uses the word's first letter as a folder and its first two letters,
        ' upper-cased, as the file name. The separators are replaced so the path works on any
        ' platform. t_hits is 2 although b.htm was added twice, so a repeated word and file pair
        ' counts once.
        Dim objValve As XmlNode = Xml("Search_Words\V\VA.xml".Replace("\"c, Path.DirectorySeparatorChar)).SelectSingleNode("/SearchList/SrchItem[@word='Valve'][@t_hits='2']")
        ' There is one ItemNode per file, in the order added, typed by the file's extension.
        Assert.Equal(New String() {"pdf", "htm"}, objValve.SelectNodes("ItemNode/@type").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray())
        Assert.Equal("g\b.htm", objValve.LastChild.InnerText)
        ' A word that starts with a digit goes to the _Num folder.
        Assert.Equal(New String() {"7up"}, Texts(Path.Combine("Search_Words", "_Num", "7(X).xml"), "//SrchItem/@word"))
        ' The master list holds each word once, in first-seen order.
        Assert.Equal(New String() {"Valve", "7up"}, Texts(Path.Combine("Search_Words", "KB_Master.XML"), "/KeyWords[@t_words='3']/Keyword/@word"))

        objWords.AddTitle("g\a.pdf", "Spec", "Fav1@kb@Spec")
        objWords.AddTitle("g\c.pdf", "Setup", "Fav1@kb@Spec@kb@Setup")
        ' Every title link that starts with Fav1@kb@Spec has that part replaced, so
        ' Fav1@kb@Spec@kb@Setup becomes Fav2@kb@Setup.
        objWords.UpdateTitles("Fav1@kb@Spec", "Fav2", Nothing, Nothing)
        ' The escaped new title reads back from the attribute as "Spec & more".
        objWords.UpdateTitles("Fav2", "Fav2", Nothing, "Spec &amp; more")
        Dim strTitles As String = Path.Combine("Search_Words", "KB_Titles.xml")
        Assert.Equal(New String() {"Fav2", "Fav2@kb@Setup"}, Texts(strTitles, "/FileTitlesLink/FT/@L"))
        Assert.Equal(New String() {"Spec & more", "Setup"}, Texts(strTitles, "/FileTitlesLink/FT/@T"))
        ' Titles keep their files through the relinking and the rename.
        Assert.Equal(New String() {"g\a.pdf", "g\c.pdf"}, Texts(strTitles, "/FileTitlesLink/FT/@F"))
    End Sub

End Class
