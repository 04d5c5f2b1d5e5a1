Imports KB_GeneralTasks

' 001 CTasks: the shared tasks that 002 and 007 call.
Public Class CTasksTests

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so every test gets its own
    ''' CTasks and no state carries from one test to the next.
    ''' </summary>
    Private ReadOnly mobjTasks As New CTasks

    <Fact>
    Public Sub XMLEscaping_RoundTripsSpecialAndNonAsciiCharacters()
        ' The input ends in "é?" so that one call covers the five XML specials, a non-ASCII letter
        ' and a question mark together.
        Dim strXML As String = mobjTasks.ReplaceSpecCharToXMLChar("A<b> & ""c"" 'd' é?")
        ' Each special becomes its entity. é (code 233) becomes a character reference whose own
        ' ampersand is escaped again, giving "&amp;#233;". The trailing question mark does not
        ' appear in the expected text.
        Assert.Equal("A&lt;b&gt; &amp; &quot;c&quot; &apos;d&apos; &amp;#233;", strXML)
        ' The reverse call undoes both layers for é, so the round trip gives back the input
        ' without its question mark.
        Assert.Equal("A<b> & ""c"" 'd' é", mobjTasks.ReplaceXMLCharToSpecChar(strXML))
        ' Only the &amp; and &lt; entities are exercised here; each comes back as its single
        ' character.
        Assert.Equal("a&b<c", mobjTasks.mstrReplaceSpecialCharecters("a&amp;b&lt;c"))
    End Sub

    ' Two characters written one after the other, and the euro sign, whose ANSI code (128)
    ' is not its code point (8364), come back as written.
    <Fact>
    Public Sub XMLEscaping_RoundTripsAdjacentCharactersAndTheEuroSign()
        ' Each line checks only the encode-then-decode round trip, not the intermediate escaped
        ' form.
        Assert.Equal("ÄÖ", mobjTasks.ReplaceXMLCharToSpecChar(mobjTasks.ReplaceSpecCharToXMLChar("ÄÖ")))
        Assert.Equal("5 € each", mobjTasks.ReplaceXMLCharToSpecChar(mobjTasks.ReplaceSpecCharToXMLChar("5 € each")))
    End Sub

    <Fact>
    Public Sub XMLToHTML_WritesTheStylesheetOutput()
        Dim strFolder As String = NewTempFolder()
        ' The template copies doc/title into an h1, so the output can be found by its heading
        ' text.
        File.WriteAllText(Path.Combine(strFolder, "page.xsl"), "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><html><body><h1><xsl:value-of select=""doc/title""/></h1></body></html></xsl:template></xsl:stylesheet>")
        ' The stylesheet is named only by the xml-stylesheet processing instruction, with an href
        ' relative to the folder that holds page.xml.
        File.WriteAllText(Path.Combine(strFolder, "page.xml"), "<?xml version=""1.0""?><?xml-stylesheet type=""text/xsl"" href=""page.xsl""?><doc><title>Pumps</title></doc>")
        mobjTasks.XMLToHTML(Path.Combine(strFolder, "page.xml"), Path.Combine(strFolder, "page.htm"))
        ' Contains rather than Equal, so any declaration or whitespace the transform writes around
        ' the markup does not matter.
        Assert.Contains("<h1>Pumps</h1>", File.ReadAllText(Path.Combine(strFolder, "page.htm")))
    End Sub

    <Fact>
    Public Sub XMLToHTML_MissingStylesheetIsRaised()
        Dim strFolder As String = NewTempFolder()
        File.WriteAllText(Path.Combine(strFolder, "page.xml"), "<?xml-stylesheet type=""text/xsl"" href=""none.xsl""?><doc/>")
        ' ThrowsAny accepts any exception type, derived types included.
        Assert.ThrowsAny(Of Exception)(Sub() mobjTasks.XMLToHTML(Path.Combine(strFolder, "page.xml"), Path.Combine(strFolder, "page.htm")))
        ' When the stylesheet is missing, no output file is left behind.
        Assert.False(File.Exists(Path.Combine(strFolder, "page.htm")))
    End Sub

    ' A selection file listing one bookset added on the given date.
    Private Shared Function WriteSelection(ByVal vstrFile As String, ByVal vstrName As String, ByVal vstrDate As String) As String
        ' The name and date are joined into the markup unescaped, so callers pass text without XML
        ' special characters. The dates are written month first, as "06/20/2006" shows.
        File.WriteAllText(vstrFile, "<KB_Selection_List><KBs><KB><KB_Name AddDate=""" & vstrDate & """>" & vstrName & "</KB_Name></KB></KBs></KB_Selection_List>")
        Return vstrFile
    End Function

    Private Shared Function ListedNames(ByVal vstrFile As String) As String()
        ' The names come back in document order, so the arrays compared below check the order as
        ' well as the content.
        Return XDocument.Load(vstrFile).Descendants("KB_Name").Select(Function(x) x.Value).ToArray()
    End Function

    <Fact>
    Public Sub KBSelectionMerge_KeepsNewestFirstAndUnMergeRemoves()
        Dim strServer As String = NewTempFolder()
        Directory.CreateDirectory(Path.Combine(strServer, "Docs"))
        ' Both install values point at the temp folder, so the local list built by the merges is
        ' strLocal inside it.
        SetInstall(strServer, strServer)
        Dim strLocal As String = Path.Combine(strServer, "Docs", "KB_Selection.xml")
        ' The first merge makes the local list; a newer bookset goes in front; a listed one is refused.
        Assert.True(mobjTasks.KBSelectionMerge(WriteSelection(Path.Combine(strServer, "old.xml"), "Old Set", "01/15/2005")))
        ' The date 06/20/2006 is later than 01/15/2005, so New Set is expected ahead of Old Set in
        ' the local list.
        Assert.True(mobjTasks.KBSelectionMerge(WriteSelection(Path.Combine(strServer, "new.xml"), "New Set", "06/20/2006")))
        ' This file is already merged and its bookset is listed, so merging it again is refused.
        Assert.False(mobjTasks.KBSelectionMerge(Path.Combine(strServer, "new.xml")))
        Assert.Equal({"New Set", "Old Set"}, ListedNames(strLocal))
        Assert.True(mobjTasks.UnMergeKBSelection("New Set"))
        Assert.Equal({"Old Set"}, ListedNames(strLocal))
    End Sub

    <Fact>
    Public Sub KBSelectionMerge_UnreadableFileReturnsFalse()
        Dim strServer As String = NewTempFolder()
        SetInstall(strServer, strServer)
        ' The root element is never closed, so the file cannot be parsed; the expectation is False
        ' rather than an exception.
        File.WriteAllText(Path.Combine(strServer, "bad.xml"), "<KB_Selection_List>")
        Assert.False(mobjTasks.KBSelectionMerge(Path.Combine(strServer, "bad.xml")))
        ' No merge has succeeded and no Docs folder exists, so there is no local list to remove a
        ' name from.
        Assert.False(mobjTasks.UnMergeKBSelection("Any"))
    End Sub

    <Fact>
    Public Sub ZipFiles_PacksTheFolder()
        Dim strFolder As String = NewTempFolder()
        File.WriteAllText(Path.Combine(strFolder, "a.htm"), "<p>a</p>")
        Using objAnswer As New DialogAnswerer
            mobjTasks.ZipFiles(strFolder, "pack.zip")
            ' No messages means no error dialog was raised while packing.
            Assert.Empty(objAnswer.Messages)
        End Using
        ' A zip archive starts with the local file header "PK".
        Assert.Equal("PK", File.ReadAllText(Path.Combine(strFolder, "pack.zip")).Substring(0, 2))
    End Sub

    <Fact>
    Public Sub ZipFiles_MissingFolderShowsTheError()
        Using objAnswer As New DialogAnswerer
            ' The folder to pack does not exist; exactly one dialog reports the error.
            mobjTasks.ZipFiles(Path.Combine(NewTempFolder(), "none"), "pack.zip")
            Assert.Single(objAnswer.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CopyFiles_CopiesThePageAndItsImage()
        Dim strSource As String = NewTempFolder()
        Dim strDest As String = Path.Combine(NewTempFolder(), "out")
        File.WriteAllText(Path.Combine(strSource, "page.htm"), "<img src=""pic.gif"">")
        File.WriteAllText(Path.Combine(strSource, "pic.gif"), "GIF89a")
        Using objAnswer As New DialogAnswerer
            ' The arguments have the same shape as clsFileCopy.mbCopyFiles takes in the file-copy
            ' tests: a mode, a number, a source page and a destination. The destination "out" does
            ' not exist beforehand.
            Assert.True(mobjTasks.CopyFiles(0, 1, Path.Combine(strSource, "page.htm"), strDest))
        End Using
        ' pic.gif is named only by the page's img src, so finding it here shows that links are
        ' followed.
        Assert.True(File.Exists(Path.Combine(strDest, "pic.gif")))
    End Sub

    <Fact>
    Public Sub PathHelpers_BookmarkAndBackSlash()
        ' The returned bookmark keeps its leading "#"; a path with no "#" gives Nothing.
        Assert.Equal("#sec2", mobjTasks.funReturnBookmark("page.htm#sec2"))
        Assert.Null(mobjTasks.funReturnBookmark("page.htm"))
        ' A missing trailing backslash is added. A path that already ends in "/" is left as it is,
        ' so either separator counts as the end.
        Assert.Equal("C:\KB\", mobjTasks.AppendBackSlash("C:\KB"))
        Assert.Equal("/srv/kb/", mobjTasks.AppendBackSlash("/srv/kb/"))
    End Sub

    <Fact>
    Public Sub CheckKBSelectionExists_ShowsTheHelpNamingTheServerWhenMissing()
        Dim strServer As String = NewTempFolder()
        SetInstall(strServer, strServer)
        Using objAnswer As New DialogAnswerer
            Assert.False(mobjTasks.checkKBSelectionExists())
            ' Only the call passing True shows the help. Two calls with one message between them
            ' means the default call stays silent.
            Assert.False(mobjTasks.checkKBSelectionExists(True))
            Assert.Single(objAnswer.Messages)
            Assert.Contains("The failed server connection location is: " & strServer, objAnswer.Messages(0))
            Directory.CreateDirectory(Path.Combine(strServer, "Docs"))
            ' An empty AddDate is accepted; the file only has to exist.
            WriteSelection(Path.Combine(strServer, "Docs", "KB_Selection.xml"), "Set", "")
            Assert.True(mobjTasks.checkKBSelectionExists())
        End Using
    End Sub

    <Fact>
    Public Sub CheckXMLCharacters_RefusesEachBadCharacterKind()
        Using objAnswer As New DialogAnswerer
            ' A name with no bad characters comes back unchanged.
            Assert.Equal("Pump Manual", mobjTasks.checkXMLCharacters("Pump Manual"))
            Assert.Null(mobjTasks.checkXMLCharacters("a&b?c@kb@"))
            ' There is one message per kind of bad character, each ending in a space, in the order
            ' &, ?, @kb@.
            Assert.Equal({"Invalid Character (&) ", "Invalid Character (?) ", "Invalid Character (@kb@) "}, objAnswer.Messages.ToArray())
        End Using
    End Sub
End Class
