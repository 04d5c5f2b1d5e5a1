Imports System.Text.RegularExpressions
Imports KB_WordRetriever

' 003 clsWordRetriever.mGet_Words on a copy of the test server tests/Data/Server.
'
' The index under tests/Data/Server/Docs/Knowledge Builder Tools/Search_Words is this indexer's
' output for that bookset. After changing the bookset, run IndexesBooksetFromTOC: it fails naming
' the folder of the fresh index; copy that folder's *.xml/*.XML files over the committed ones.
Public Class WordRetrieverTests
    ''' <summary>
    ''' This bookset folder under Docs in the copied server holds KB_TOC.xml, the book folders and
    ''' the committed index.
    ''' </summary>
    Private Const SET_NAME As String = "Knowledge Builder Tools"
    ''' <summary>
    ''' This is an XPath into a book file. It is given as the start argument of the mode 4 runs, so
    ''' that only the files of this one heading are indexed.
    ''' </summary>
    Private Const TROUBLESHOOTING As String = "Book_Master/Book_Headings/Heading[HName='Troubleshooting']"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own server copy and can
    ''' change or delete files freely.
    ''' </summary>
    Private ReadOnly mstrServer As String
    Private ReadOnly mstrSet As String
    ''' <summary>
    ''' The committed index is moved here, outside the bookset, so that the fresh index can be
    ''' compared against it.
    ''' </summary>
    Private ReadOnly mstrCommittedIndex As String

    ' Reports each indexed file; optionally stops the run at the first one.
    Private Class StatusRecorder
        Implements ISearchEvents
        Public ReadOnly Files As New List(Of String)
        ''' <summary>
        ''' When this is set, the first status report sets SearchStop, so the run ends after one
        ''' file.
        ''' </summary>
        Public StopRun As clsWordRetriever

        Public Sub evtSearchStatus(ByVal sFileName As String) Implements ISearchEvents.evtSearchStatus
            Files.Add(sFileName)
            If StopRun IsNot Nothing Then StopRun.SearchStop = True
        End Sub
    End Class

    Public Sub New()
        mstrServer = CopyTestServer()
        mstrSet = Path.Combine(mstrServer, "Docs", SET_NAME)
        ' NewTempFolder creates the folder, but Directory.Move needs a destination that does not
        ' exist yet, so the folder is deleted first.
        mstrCommittedIndex = NewTempFolder()
        ' The committed index is kept aside; each run writes a fresh one.
        Directory.Delete(mstrCommittedIndex)
        Directory.Move(Path.Combine(mstrSet, "Search_Words"), mstrCommittedIndex)
        ' The client is an unrelated empty folder and the server is the copy. My Documents is also
        ' moved to a temp folder, so favourites never touch a real profile.
        SetInstall(NewTempFolder(), mstrServer)
        SetMyDocuments(NewTempFolder())
    End Sub

    ' Runs mGet_Words with every message box answered; returns the messages shown.
    Private Function Run(ByVal objRetriever As clsWordRetriever, ByVal vintMode As Short, ByVal vintType As Short, ByVal vstrSource As String, ByVal vstrOutput As String, Optional ByVal vstrStart As String = Nothing, Optional ByVal vstrEnd As String = Nothing, Optional ByVal vblnShowWord As Boolean = False) As List(Of String)
        ' Only dialogs opened during mGet_Words are answered. Disposing stops the timer, so a form
        ' left open afterwards, such as wordlistfrm, stays open.
        Using objAnswerer As New DialogAnswerer()
            objRetriever.SetLangID("ENU")
            objRetriever.mGet_Words(vintMode, vintType, vstrSource, vstrOutput, vstrStart, vstrEnd, Nothing, vblnShowWord)
            Return objAnswerer.Messages
        End Using
    End Function

    ' The text of an index file (UTF-16) without its comments, which carry the date.
    Private Shared Function IndexText(ByVal vstrFile As String) As String
        ' File.ReadAllText finds the byte order mark and decodes UTF-16. The lazy, Singleline
        ' match removes each comment, even one spanning several lines, together with its line end,
        ' so runs on different days compare equal.
        Return Regex.Replace(File.ReadAllText(vstrFile), "<!--.*?-->\r?\n?", "", RegexOptions.Singleline)
    End Function

    Private Shared Function IndexFiles(ByVal vstrFolder As String) As List(Of String)
        Return Directory.GetFiles(vstrFolder, "*.*", SearchOption.AllDirectories).Where(Function(s) s.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)).Select(Function(s) s.Substring(vstrFolder.Length)).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
    End Function

    ' A string of 003's own LoadResString table.
    Private Shared Function LoadRetrieverString(ByVal vintID As Integer) As String
        ' Texts are looked up by key, "str" plus the number (121 gives "str121"), so the
        ' assertions follow the resource table rather than fixed wording.
        Return New Resources.ResourceManager("KB_WordRetriever.LoadResString", GetType(clsWordRetriever).Assembly).GetString("str" & vintID)
    End Function

    <Fact>
    Public Sub IndexesBooksetFromTOC()
        Dim objRetriever As New clsWordRetriever
        Dim objStatus As New StatusRecorder
        Dim strIndex As String = Path.Combine(mstrSet, "Search_Words")
        objRetriever.evts = objStatus

        ' Mode 0 and type 0 on KB_TOC.xml index the whole bookset into its own Search_Words
        ' folder. No message box may appear.
        Assert.Empty(Run(objRetriever, 0, 0, Path.Combine(mstrSet, "KB_TOC.xml"), mstrSet))

        ' Files are reported in TOC order, and the list includes non-HTML files such as the PDF,
        ' the Word document, the text file and the XML.
        Assert.Equal({"kb_help.htm", "navigating.htm", "searching.htm", "favorites.htm", "glossary.xml", "readme.txt", "notfound.htm", "favnotfound.htm", "quickref.pdf", "notes.doc"}, objStatus.Files)
        ' A word goes to <first letter>\<first two letters>.xml; its entries name the files it is in.
        Assert.Contains("<SrchItem word=""server"" t_hits=""1"">", IndexText(Path.Combine(strIndex, "S", "SE.xml")))
        ' Entries name each file relative to the bookset folder, with its book's folder in front.
        Assert.Contains(">KB_Help\notfound.htm</ItemNode>", IndexText(Path.Combine(strIndex, "S", "SE.xml")))
        ' The PDF (through Acrobat), the Word document and the PDF book's keyword are indexed too.
        Assert.Contains(">Manuals\quickref.pdf</ItemNode>", IndexText(Path.Combine(strIndex, "F", "F.xml")))
        Assert.Contains(">Notes\notes.doc</ItemNode>", IndexText(Path.Combine(strIndex, "F", "FA.xml")))
        Assert.DoesNotContain("notes.doc", IndexText(Path.Combine(strIndex, "S", "SH.xml")))
        ' Each file's title and link (book acronym and headings) for the Contents tree.
        Assert.Contains("<FT F=""KB_Help\notfound.htm"" T=""Bookset Content Cannot be Found"" L=""KB_Help@kb@Troubleshooting@kb@Bookset Content Cannot be Found""/>", IndexText(Path.Combine(strIndex, "KB_Titles.xml")))
        ' The whole index is the one committed for the other parts' tests.
        Assert.True(IndexFiles(mstrCommittedIndex).SequenceEqual(IndexFiles(strIndex)), "index files differ; fresh index: " & strIndex)
        For Each strFile As String In IndexFiles(strIndex)
            Assert.True(IndexText(mstrCommittedIndex & strFile) = IndexText(strIndex & strFile), strFile & " differs; fresh index: " & strIndex)
        Next
    End Sub

    <Fact>
    Public Sub TitlesNameAFileGivenInPieces()
        Dim strBook As String = Path.Combine(mstrSet, "KB_Help", "Book_KB_Help.xml")
        ' Splitting the file name across a CDATA section checks that the whole text of HFile is
        ' read, not just its first text node.
        File.WriteAllText(strBook, File.ReadAllText(strBook).Replace("<HFile>favorites.htm</HFile>", "<HFile>favorites<![CDATA[.htm]]></HFile>"))

        Run(New clsWordRetriever, 0, 0, Path.Combine(mstrSet, "KB_TOC.xml"), mstrSet)

        Assert.Contains("<FT F=""KB_Help\favorites.htm"" T=""Using Favorites Tab""", IndexText(Path.Combine(mstrSet, "Search_Words", "KB_Titles.xml")))
    End Sub

    <Fact>
    Public Sub MissingBookFileIsLoggedAndReported()
        ' The TOC still lists this page, so the bookset run meets a file that is not there.
        File.Delete(Path.Combine(mstrSet, "KB_Help", "favorites.htm"))

        Dim lstMessages As List(Of String) = Run(New clsWordRetriever, 0, 0, Path.Combine(mstrSet, "KB_TOC.xml"), mstrSet)

        ' The run shows exactly one message box (str121), then goes on to index the rest of the
        ' bookset.
        Assert.Equal({LoadRetrieverString(121)}, lstMessages)
        Dim strLog As String = File.ReadAllText(Path.Combine(mstrSet, "Search_Words", "SearchWords_Log.txt"))
        Assert.Contains("favorites.htm", strLog)
        Assert.Contains(LoadRetrieverString(130), strLog)
        ' The rest of the bookset is indexed.
        Assert.True(File.Exists(Path.Combine(mstrSet, "Search_Words", "KB_Master.XML")))
    End Sub

    <Fact>
    Public Sub IndexesOneBookWithProgressForm()
        Dim strOut As String = NewTempFolder()

        ' Mode 1 and type 1 index a single book file. With vblnShowWord set, the progress form
        ' wordlistfrm stays open after the call.
        Assert.Empty(Run(New clsWordRetriever, 1, 1, Path.Combine(mstrSet, "KB_Help", "Book_KB_Help.xml"), strOut, vblnShowWord:=True))

        Dim objForm As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "wordlistfrm")
        Try
            Assert.True(objForm.Visible)
            Assert.StartsWith(LoadRetrieverString(119), objForm.Controls.Find("lblWordListCount", True)(0).Text)
            Assert.Equal(LoadRetrieverString(120), objForm.Controls.Find("lblSWStartUp", True)(0).Text)
        Finally
            ' The form is closed here because the open forms are shared with later tests, and the
            ' answerer no longer answers them.
            objForm.Close()
        End Try
        ' The entries name the book's folder, for its headings' pages and for the book's own file.
        Assert.Contains(">KB_Help\searching.htm</ItemNode>", IndexText(Path.Combine(strOut, "Search_Words", "B", "BA.xml")))
        ' The book's own file is listed with the book's folder prefix, just like its headings'
        ' pages.
        Assert.Contains(">KB_Help\kb_help.htm</ItemNode>", IndexText(Path.Combine(strOut, "Search_Words", "B", "BR.xml")))
        ' Only a bookset run writes the titles.
        Assert.False(File.Exists(Path.Combine(strOut, "Search_Words", "KB_Titles.xml")))
    End Sub

    <Fact>
    Public Sub SecondRunOfOneRetrieverIndexesTheBookAgain()
        Dim objRetriever As New clsWordRetriever
        Dim strOut As String = NewTempFolder()
        Dim strMaster As String = Path.Combine(strOut, "Search_Words", "KB_Master.XML")

        ' The same retriever runs twice. Search_Words is deleted between the runs, so the second
        ' run must write everything again.
        Assert.Empty(Run(objRetriever, 0, 1, Path.Combine(mstrSet, "KB_Help", "Book_KB_Help.xml"), strOut))
        Dim strFirst As String = IndexText(strMaster)
        Directory.Delete(Path.Combine(strOut, "Search_Words"), True)
        Assert.Empty(Run(objRetriever, 0, 1, Path.Combine(mstrSet, "KB_Help", "Book_KB_Help.xml"), strOut))

        ' This checks that the first index actually holds a word, so the equality below cannot
        ' pass on two empty indexes.
        Assert.Contains("word=""Finds""", strFirst)
        ' An equal master shows that the first run leaves no state behind that would drop words
        ' from the second.
        Assert.Equal(strFirst, IndexText(strMaster))
    End Sub

    <Fact>
    Public Sub IndexesOneFileBetweenBookmarks()
        Dim strOut As String = NewTempFolder()

        ' Mode 2 and type 2 index one file, only between the bookmarks "basic" and "options".
        ' "Finds" lies inside that range and "Match" lies outside it.
        Assert.Empty(Run(New clsWordRetriever, 2, 2, Path.Combine(mstrSet, "KB_Help", "searching.htm"), strOut, "basic", "options"))

        Dim strMaster As String = IndexText(Path.Combine(strOut, "Search_Words", "KB_Master.XML"))
        Assert.Contains("word=""Finds""", strMaster)
        Assert.DoesNotContain("word=""Match""", strMaster)
        ' The pattern allows any folder in front of \searching.htm.
        Assert.Matches(">[^<>]*\\searching\.htm</ItemNode>", IndexText(Path.Combine(strOut, "Search_Words", "F", "FI.xml")))
    End Sub

    <Fact>
    Public Sub IndexesHeadingsOfTransformedXml()
        Dim strOut As String = NewTempFolder()

        ' Mode 3 and type 3 take an XML file together with its stylesheet.
        Assert.Empty(Run(New clsWordRetriever, 3, 3, Path.Combine(mstrSet, "KB_Help", "glossary.xml"), strOut))

        ' The headings of the page its stylesheet makes, upper-cased; not the text under them.
        Dim strMaster As String = IndexText(Path.Combine(strOut, "Search_Words", "KB_Master.XML"))
        Assert.Contains("word=""GLOSSARY""", strMaster)
        Assert.Contains("word=""TOPIC""", strMaster)
        Assert.DoesNotContain("word=""PAGE""", strMaster)
    End Sub

    ' A word file whose XML cannot be written is kept; one of another text extension gets its own XML.
    <Fact>
    Public Sub ConversionLosesNoWordFile()
        Dim strOut As String = NewTempFolder()
        Dim strWords As String = Path.Combine(strOut, "Search_Words")
        ' A directory named FI.xml makes the XML for FI impossible to write. The error then names
        ' clsTextToXML::mGenerateXML, and FI.txt is left in place.
        Directory.CreateDirectory(Path.Combine(strWords, "F", "FI.xml"))
        Directory.CreateDirectory(Path.Combine(strWords, "N"))
        ' This word file uses the layout "$##$word%%File:path$##$" with a .TEXT extension, and it
        ' still gets its own NOTES.xml.
        File.WriteAllText(Path.Combine(strWords, "N", "NOTES.TEXT"), "$##$notes%%File:KB_Help\notes.htm$##$")

        Dim lstMessages As List(Of String) = Run(New clsWordRetriever, 2, 2, Path.Combine(mstrSet, "KB_Help", "searching.htm"), strOut)

        Assert.Contains(lstMessages, Function(s) s.Contains("clsTextToXML::mGenerateXML"))
        Assert.Contains("$##$Finds%%", File.ReadAllText(Path.Combine(strWords, "F", "FI.txt")))
        Assert.Contains("<SrchItem word=""notes"" t_hits=""1"">", IndexText(Path.Combine(strWords, "N", "NOTES.xml")))
    End Sub

    <Fact>
    Public Sub MissingSingleFileIsReported()
        Dim strOut As String = NewTempFolder()

        ' A missing single file gives the same str121 message, and its name is written to the log.
        Assert.Equal({LoadRetrieverString(121)}, Run(New clsWordRetriever, 2, 2, Path.Combine(mstrSet, "KB_Help", "missing.htm"), strOut))
        Assert.Contains("missing.htm", File.ReadAllText(Path.Combine(strOut, "Search_Words", "SearchWords_Log.txt")))
    End Sub

    <Fact>
    Public Sub DynamicHelpIndexesOnlyTheQueriedHeadings()
        Dim strOut As String = NewTempFolder()

        ' Mode 4 reads KB_TOC.xml with a heading XPath as the start. "server" comes from the
        ' Troubleshooting pages; "Basic" and "Version" are in other headings, so they must be
        ' absent.
        Assert.Empty(Run(New clsWordRetriever, 4, 0, Path.Combine(mstrSet, "KB_TOC.xml"), strOut, TROUBLESHOOTING))

        Dim strMaster As String = IndexText(Path.Combine(strOut, "Search_Words", "KB_Master.XML"))
        Assert.Contains("word=""server""", strMaster)
        Assert.DoesNotContain("word=""Basic""", strMaster)
        Assert.DoesNotContain("word=""Version""", strMaster)
    End Sub

    <Fact>
    Public Sub DynamicHelpIndexesTheFilesDirectlyUnderTheQueriedHeading()
        Dim strOut As String = NewTempFolder()

        Assert.Empty(Run(New clsWordRetriever, 4, 0, Path.Combine(mstrSet, "KB_TOC.xml"), strOut, "Book_Master/Book_Headings/Heading[HName='Using Favorites Tab']"))

        Assert.Contains("word=""Add""", IndexText(Path.Combine(strOut, "Search_Words", "KB_Master.XML")))
    End Sub

    <Fact>
    Public Sub SearchStopEndsTheRun()
        Dim objRetriever As New clsWordRetriever
        ' The recorder stops the very retriever that reports to it.
        Dim objStatus As New StatusRecorder With {.StopRun = objRetriever}
        objRetriever.evts = objStatus

        Assert.Empty(Run(objRetriever, 0, 0, Path.Combine(mstrSet, "KB_TOC.xml"), mstrSet))

        Assert.True(objRetriever.SearchStop)
        Assert.Equal({"kb_help.htm"}, objStatus.Files)
        ' Stopping early leaves no KB_Master.XML, because the master is written only when a run
        ' finishes.
        Assert.False(File.Exists(Path.Combine(mstrSet, "Search_Words", "KB_Master.XML")))
    End Sub

    <Fact>
    Public Sub WordIsInstalled()
        Assert.True(New clsWordRetriever().bCheckifwordInstalled())
    End Sub
End Class
