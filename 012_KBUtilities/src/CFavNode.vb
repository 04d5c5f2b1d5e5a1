' One favourite addressed by an acro ("Fav3", "Fav3@kb@Spec@kb@Setup"): its Book in the
' favourites KB_TOC.xml and, below a book, its Heading in the book's own XML (BOOK_Fav3.xml).
' A book whose Book_File carries a type attribute is a single document and has no book XML.
' Shared by the favourites repository classes; it shows no message and lets errors rise.
Friend Class CFavNode

    Friend Const SEPARATOR As String = "@kb@"

    Public TocDoc As XmlDocument
    Public Book As XmlElement
    Public BookDoc As XmlDocument
    Public Heading As XmlElement
    ' 0 for a book, 1 to 3 for H1 to H3
    Public Level As Integer

    ' The favourites folder with a trailing separator: CFavorites.Location, or where
    ' AddNewUser makes it while it is missing.
    Public Shared Function Folder() As String
        Folder = New CFavorites().Location
        If Folder = "" Then Folder = New CSystemInfo().MyDocsLocation & "\KB_Favorites\"
    End Function

    ' The contents file.
    Public Shared Function TocFile() As String
        TocFile = Folder() & "KB_TOC.xml"
    End Function

    ' The XML file read through a stream (no URL resolution); Nothing when it is missing.
    Public Shared Function LoadXml(ByVal vstrFile As String) As XmlDocument
        LoadXml = Nothing
        If Not File.Exists(vstrFile) Then Exit Function
        LoadXml = New XmlDocument
        LoadXml.XmlResolver = Nothing
        Using objStream As New FileStream(vstrFile, FileMode.Open, FileAccess.Read)
            LoadXml.Load(objStream)
        End Using
    End Function

    Public Shared Sub SaveXml(ByVal vobjDoc As XmlDocument, ByVal vstrFile As String)
        Using objStream As New FileStream(vstrFile, FileMode.Create, FileAccess.Write)
            vobjDoc.Save(objStream)
        End Using
    End Sub

    ' Entities back to characters, as CTasks.ReplaceXMLCharToSpecChar does, so that escaped and
    ' plain spellings of a name compare equal.
    Public Shared Function Decode(ByVal vstrName As String) As String
        Decode = vstrName & ""
        Do While InStr(Decode, "&amp;") > 0
            Decode = Replace(Decode, "&amp;", "&")
        Loop
        Decode = Replace(Replace(Replace(Replace(Replace(Decode, "&lt;", "<"), "&gt;", ">"), "&quot;", Chr(34)), "&quote;", Chr(34)), "&apos;", "'")
        Decode = Text.RegularExpressions.Regex.Replace(Decode, "&#(\d+);?", Function(m) ChrW(CInt(m.Groups(1).Value)))
    End Function

    ' Characters to entities, as CTasks.ReplaceSpecCharToXMLChar stores names.
    Public Shared Function Escape(ByVal vstrName As String) As String
        Dim objChar As Char
        Escape = ""
        For Each objChar In Replace(vstrName & "", "?", "")
            If AscW(objChar) < 30 OrElse AscW(objChar) > 126 Then Escape &= "&#" & AscW(objChar) & ";" Else Escape &= objChar
        Next
        Escape = Replace(Replace(Replace(Replace(Replace(Escape, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), Chr(34), "&quot;"), "'", "&apos;")
    End Function

    Public Shared Function LevelOf(ByVal vobjHeading As XmlElement) As Integer
        LevelOf = CInt(Val(Mid(vobjHeading.GetAttribute("level"), 2)))
    End Function

    ' Moves the level of vobjNode (when a Heading) and of every heading below it by vintBy.
    Public Shared Sub ShiftLevels(ByVal vobjNode As XmlNode, ByVal vintBy As Integer)
        Dim objHeading As XmlElement
        For Each objHeading In vobjNode.SelectNodes("descendant-or-self::Heading")
            objHeading.SetAttribute("level", "H" & (LevelOf(objHeading) + vintBy))
        Next
    End Sub

    ' The deepest heading level at or below vobjNode; 0 when it holds none.
    Public Shared Function DeepestLevel(ByVal vobjNode As XmlNode) As Integer
        Dim objHeading As XmlElement
        For Each objHeading In vobjNode.SelectNodes("descendant-or-self::Heading")
            If LevelOf(objHeading) > DeepestLevel Then DeepestLevel = LevelOf(objHeading)
        Next
    End Function

    ' The previous (or next) sibling element of the same name; Nothing at the edge.
    Public Shared Function Sibling(ByVal vobjElement As XmlElement, ByVal vbPrevious As Boolean) As XmlElement
        Dim objNode As XmlNode = vobjElement
        Do
            If vbPrevious Then objNode = objNode.PreviousSibling Else objNode = objNode.NextSibling
            If objNode Is Nothing Then Return Nothing
            If objNode.Name = vobjElement.Name Then Return CType(objNode, XmlElement)
        Loop
    End Function

    ' True when the heading's name (or its FLinkValue, as server books may give) is vstrName.
    Public Shared Function NameIs(ByVal vobjHeading As XmlElement, ByVal vstrName As String) As Boolean
        Dim objName As XmlElement = vobjHeading("HName")
        If objName Is Nothing Then Return False
        NameIs = Decode(objName.InnerText) = Decode(vstrName) OrElse (objName.HasAttribute("FLinkValue") AndAlso Decode(objName.GetAttribute("FLinkValue")) = Decode(vstrName))
    End Function

    ' The Book of vobjToc whose Book_Acro is vstrAcro; Nothing when none.
    Public Shared Function FindBook(ByVal vobjToc As XmlDocument, ByVal vstrAcro As String) As XmlElement
        Dim objBook As XmlElement
        FindBook = Nothing
        For Each objBook In vobjToc.SelectNodes("/KB_Master/KB_Books/Book")
            If Not objBook("Book_Acro") Is Nothing AndAlso Decode(Trim(objBook("Book_Acro").InnerText)) = Decode(Trim(vstrAcro)) Then Return objBook
        Next
    End Function

    ' The favourites contents, with no node addressed yet.
    Public Shared Function Open() As CFavNode
        Open = New CFavNode
        Open.TocDoc = LoadXml(TocFile())
        If Open.TocDoc Is Nothing Then Throw New FileNotFoundException(TocFile())
    End Function

    ' The node of vstrAcro; Nothing when no book or heading has it.
    Public Shared Function Find(ByVal vstrAcro As String) As CFavNode
        Dim objNode As CFavNode = Open()
        Dim objChild As XmlElement
        Dim objParent As XmlNode
        Dim strParts() As String = Split(Trim(vstrAcro), SEPARATOR)
        Dim intLevel As Integer

        Find = Nothing
        objNode.Book = FindBook(objNode.TocDoc, strParts(0))
        If objNode.Book Is Nothing Then Exit Function
        If UBound(strParts) > 3 Then Exit Function
        If UBound(strParts) > 0 AndAlso Not objNode.LoadBookDoc() Then Exit Function
        For intLevel = 1 To UBound(strParts)
            If intLevel = 1 Then objParent = objNode.Children() Else objParent = objNode.Heading
            objNode.Heading = Nothing
            For Each objChild In objParent.SelectNodes("Heading")
                If NameIs(objChild, strParts(intLevel)) Then
                    objNode.Heading = objChild
                    Exit For
                End If
            Next
            If objNode.Heading Is Nothing Then Exit Function
        Next
        objNode.Level = UBound(strParts)
        Find = objNode
    End Function

    ' The Book element or the Heading element.
    Public Function Element() As XmlElement
        If Level = 0 Then Element = Book Else Element = Heading
    End Function

    ' Where the children of this node go: Book_Headings of the book XML, or the Heading.
    Public Function Children() As XmlElement
        If Level > 0 Then Return Heading
        Children = BookDoc.DocumentElement("Book_Headings")
        If Children Is Nothing Then Children = CType(BookDoc.DocumentElement.AppendChild(BookDoc.CreateElement("Book_Headings")), XmlElement)
    End Function

    ' Reads the book XML; False for a document book.
    Public Function LoadBookDoc() As Boolean
        If Book("Book_File").Attributes.Count > 0 Then Return False
        BookDoc = LoadXml(Folder() & Book("Book_File").InnerText)
        LoadBookDoc = Not BookDoc Is Nothing
    End Function

    ' Makes sure the book has a book XML: a document book gets BOOK_<acro>.xml holding its
    ' document under Book_Master/Book, and its Book_File then names that file, without type.
    Public Function MakeBookDoc() As Boolean
        Dim objFile As XmlElement = Book("Book_File")
        If Not BookDoc Is Nothing OrElse LoadBookDoc() Then Return True
        If objFile.Attributes.Count = 0 Then Return False
        BookDoc = New XmlDocument
        BookDoc.AppendChild(BookDoc.CreateElement("Book_Master"))
        BookDoc.DocumentElement.AppendChild(BookDoc.CreateElement("Book")).AppendChild(BookDoc.ImportNode(objFile, True))
        BookDoc.DocumentElement.AppendChild(BookDoc.CreateElement("Book_Headings"))
        objFile.RemoveAll()
        objFile.InnerText = "BOOK_" & Trim(Book("Book_Acro").InnerText) & ".xml"
        MakeBookDoc = True
    End Function

    ' Appends a book, last in KB_Books, with a new "FavN" acro; vstrType "" makes Book_File
    ' name a book XML. Returns the node of the new book.
    Public Function AddBook(ByVal vstrName As String, ByVal vstrType As String, ByVal vstrFile As String) As CFavNode
        Dim objBooks As XmlNode = TocDoc.SelectSingleNode("/KB_Master/KB_Books")
        Dim objBook As XmlElement
        Dim objFile As XmlElement
        Dim intMax As Integer

        If objBooks Is Nothing Then objBooks = TocDoc.DocumentElement.AppendChild(TocDoc.CreateElement("KB_Books"))
        For Each objBook In objBooks.SelectNodes("Book/Book_Acro")
            If objBook.InnerText Like "Fav#*" AndAlso Val(Mid(objBook.InnerText, 4)) > intMax Then intMax = CInt(Val(Mid(objBook.InnerText, 4)))
        Next
        objBook = TocDoc.CreateElement("Book")
        objBook.AppendChild(TocDoc.CreateElement("Book_Name")).InnerText = vstrName
        objBook.AppendChild(TocDoc.CreateElement("Book_Acro")).InnerText = "Fav" & (intMax + 1)
        objFile = CType(objBook.AppendChild(TocDoc.CreateElement("Book_File")), XmlElement)
        objFile.InnerText = vstrFile
        If vstrType <> "" Then objFile.SetAttribute("type", vstrType)
        objBooks.AppendChild(objBook)
        AddBook = New CFavNode
        AddBook.TocDoc = TocDoc
        AddBook.Book = objBook
    End Function

    ' Appends a heading at vintLevel, last under vobjParent of the book XML.
    Public Function AddHeading(ByVal vobjParent As XmlNode, ByVal vintLevel As Integer, ByVal vstrName As String, ByVal vstrType As String, ByVal vstrFile As String) As XmlElement
        AddHeading = BookDoc.CreateElement("Heading")
        AddHeading.SetAttribute("level", "H" & vintLevel)
        AddHeading.SetAttribute("type", vstrType)
        AddHeading.AppendChild(BookDoc.CreateElement("HName")).InnerText = vstrName
        AddHeading.AppendChild(BookDoc.CreateElement("HFile")).InnerText = vstrFile
        vobjParent.AppendChild(AddHeading)
    End Function

    ' Writes the contents file and, when read or made, the book XML.
    Public Sub Save()
        SaveXml(TocDoc, TocFile())
        If Not BookDoc Is Nothing Then SaveXml(BookDoc, Folder() & Book("Book_File").InnerText)
    End Sub

End Class
