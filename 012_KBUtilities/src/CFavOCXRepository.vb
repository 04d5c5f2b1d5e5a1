' The user's favourites as files: <Favorites>\KB_TOC.xml lists the books (a document, a link
' "FullLink" into a bookset, or a book with its own BOOK_FavN.xml of H1-H3 headings). 002 and
' 007 change them only through these calls and patch their trees when a call returns True.
' Names come escaped (GNReplaceSpecialCharacters) and are stored as given.
Public Class CFavOCXRepository

    Private Const MY_FAVORITES As String = "My Favorites"

    ' Makes the favourites folder and an empty contents file, so CFavorites.Location is set.
    Public Function AddNewUser() As Boolean
        AddNewUser = False
        Try
            Directory.CreateDirectory(CFavNode.Folder())
            If Not File.Exists(CFavNode.TocFile()) Then File.WriteAllText(CFavNode.TocFile(), "<KB_Master><KB_Books /></KB_Master>")
            AddNewUser = New CFavorites().Location <> ""
        Catch ex As Exception
            AddNewUser = False
        End Try
    End Function

    ' Adds the document vstrDocPath (relative to the favourites folder, or a full path) named
    ' vstrName: vintAddTo 3 a new book, 2 after the last sibling of vstrAcro, 1 after the last
    ' child of vstrAcro (a document book first gets its own book XML). The new entry is always
    ' the last one, as the caller reads it back from there.
    Public Function AddBookFileToFav(ByVal vstrAcro As String, ByVal vstrDocPath As String, ByVal vstrName As String, ByVal vintAddTo As Integer) As Boolean
        Dim objNode As CFavNode
        Dim strType As String

        AddBookFileToFav = False
        Try
            ' The type is the text after the last dot (frmAddNode's rule): "{guid}\a.htm\a.htm" gives "htm".
            strType = LCase(Mid(vstrDocPath, InStrRev(vstrDocPath, ".") + 1))
            If vintAddTo = 3 OrElse (vintAddTo = 2 AndAlso InStr(vstrAcro, CFavNode.SEPARATOR) = 0) Then
                objNode = CFavNode.Open()
                objNode.AddBook(vstrName, strType, vstrDocPath)
            Else
                objNode = CFavNode.Find(vstrAcro)
                If objNode Is Nothing Then Exit Function
                If vintAddTo = 2 Then
                    objNode.AddHeading(objNode.Heading.ParentNode, objNode.Level, vstrName, strType, vstrDocPath)
                ElseIf vintAddTo = 1 AndAlso objNode.Level < 3 AndAlso objNode.MakeBookDoc() Then
                    objNode.AddHeading(objNode.Children(), objNode.Level + 1, vstrName, strType, vstrDocPath)
                Else
                    Exit Function
                End If
            End If
            objNode.Save()
            AddBookFileToFav = True
        Catch ex As Exception
            AddBookFileToFav = False
        End Try
    End Function

    ' Gives the book or heading of vstrAcro the name vstrName.
    Public Function RenameNode(ByVal vstrAcro As String, ByVal vstrName As String) As Boolean
        Dim objNode As CFavNode

        RenameNode = False
        Try
            objNode = CFavNode.Find(vstrAcro)
            If objNode Is Nothing Then Exit Function
            If objNode.Level = 0 Then
                objNode.Book("Book_Name").InnerText = vstrName
            Else
                objNode.Heading("HName").InnerText = vstrName
            End If
            objNode.Save()
            RenameNode = True
        Catch ex As Exception
            RenameNode = False
        End Try
    End Function

    ' Removes the book (and its book XML) or the heading with everything below it.
    Public Function DeleteNode(ByVal vstrAcro As String) As Boolean
        Dim objNode As CFavNode
        Dim strBookFile As String = ""

        DeleteNode = False
        Try
            objNode = CFavNode.Find(vstrAcro)
            If objNode Is Nothing Then Exit Function
            If objNode.Level = 0 AndAlso objNode.Book("Book_File").Attributes.Count = 0 Then strBookFile = CFavNode.Folder() & objNode.Book("Book_File").InnerText
            objNode.Element().ParentNode.RemoveChild(objNode.Element())
            objNode.Save()
            If strBookFile <> "" AndAlso File.Exists(strBookFile) Then File.Delete(strBookFile)
            DeleteNode = True
        Catch ex As Exception
            DeleteNode = False
        End Try
    End Function

    ' 007 "Add to Favorites": a new last book named after the link's last part, whose
    ' Book_File is the link itself (type "FullLink"). Makes the favourites first if missing.
    Public Function AddNodeToFav(ByVal vstrFullLink As String) As Boolean
        Dim objNode As CFavNode
        Dim strName As String

        AddNodeToFav = False
        Try
            If Len(vstrFullLink) = 0 Then Exit Function
            If New CFavorites().Location = "" AndAlso Not AddNewUser() Then Exit Function
            strName = vstrFullLink
            If InStrRev(strName, CFavNode.SEPARATOR) > 0 Then strName = Mid(strName, InStrRev(strName, CFavNode.SEPARATOR) + Len(CFavNode.SEPARATOR))
            objNode = CFavNode.Open()
            objNode.AddBook(CFavNode.Escape(CFavNode.Decode(strName)), "FullLink", vstrFullLink)
            objNode.Save()
            AddNodeToFav = True
        Catch ex As Exception
            AddNodeToFav = False
        End Try
    End Function

    ' The file a link names, with its bookmark: "Set@kb@BookAcro[@kb@H1[@kb@H2...]]" (Set = the
    ' bookset's name or acronym) gives <Server>\Docs\<Book_Path>\<HFile><BookMark>; a favourite
    ' ("FavN@kb@...", also after "My Favorites@kb@") its own document. A heading without a file
    ' gives its parent's. "" when the link cannot be resolved.
    Public Function GetCompleteFilePath(ByVal vstrFullLink As String) As String
        Try
            GetCompleteFilePath = ResolveLink(vstrFullLink, True)
        Catch ex As Exception
            GetCompleteFilePath = ""
        End Try
    End Function

    ' The link with a leading bookset acronym replaced by the bookset's name (the inverse of
    ' CKBContentRepositories.replaceWithAcro); unchanged when no bookset has that acronym.
    Public Function checkAndReplaceAcroWithBookSet(ByVal vstrFullLink As String) As String
        Dim objRepositories As New CKBContentRepositories
        Dim strAcro As String
        Dim varName As Object

        checkAndReplaceAcroWithBookSet = vstrFullLink
        Try
            strAcro = Split(vstrFullLink & "", CFavNode.SEPARATOR)(0)
            If strAcro = "" Then Exit Function
            For Each varName In objRepositories.GetAvailableProducts()
                If CStr(varName) <> MY_FAVORITES AndAlso objRepositories.GetKBAcro(CStr(varName)) = strAcro Then
                    Return CStr(varName) & Mid(vstrFullLink, Len(strAcro) + 1)
                End If
            Next
        Catch ex As Exception
            checkAndReplaceAcroWithBookSet = vstrFullLink
        End Try
    End Function

    ' vbFavorites lets the link name a favourite; a favourite's FullLink is resolved on the
    ' server only, so links cannot loop.
    Private Function ResolveLink(ByVal vstrLink As String, ByVal vbFavorites As Boolean) As String
        Dim objRepositories As New CKBContentRepositories
        Dim objToc As XmlDocument
        Dim objBook As XmlElement
        Dim objBookDoc As New XmlDocument
        Dim objNode As XmlNode
        Dim strParts() As String
        Dim strSet As String = ""
        Dim strFolder As String
        Dim strBase As String
        Dim strFile As String
        Dim strType As String
        Dim strServer As String
        Dim varName As Object

        ResolveLink = ""
        If Len(vstrLink) = 0 Then Exit Function
        If vbFavorites AndAlso InStr(1, vstrLink, MY_FAVORITES & CFavNode.SEPARATOR, CompareMethod.Text) = 1 Then vstrLink = Mid(vstrLink, Len(MY_FAVORITES & CFavNode.SEPARATOR) + 1)
        strParts = Split(vstrLink, CFavNode.SEPARATOR)

        If vbFavorites Then
            objToc = CFavNode.LoadXml(CFavNode.TocFile())
            If Not objToc Is Nothing Then objBook = CFavNode.FindBook(objToc, strParts(0))
            If Not objBook Is Nothing Then
                strFile = objBook("Book_File").InnerText
                strType = objBook("Book_File").GetAttribute("type")
                If objBook("Book_File").Attributes.Count = 0 Then
                    objBookDoc = CFavNode.LoadXml(CFavNode.Folder() & strFile)
                    objNode = objBookDoc.SelectSingleNode("/Book_Master/Book/Book_File")
                    strFile = objNode.InnerText
                    strType = CType(objNode, XmlElement).GetAttribute("type")
                End If
                strFile = HeadingFile(objBookDoc, strParts, 1, "", strFile, strType)
                If strFile = "" Then Return ""
                If strType = "FullLink" Then Return ResolveLink(strFile, False)
                ' A full path stays; a relative one is in the favourites folder, where a copied XML
                ' page sits in a folder of its own name (as 002 CKB_Fav.tvfav_AfterSelect opens it).
                If InStr(strFile, ":") > 0 OrElse Left(strFile, 1) = "\" OrElse Left(strFile, 1) = "/" Then Return strFile
                If LCase(Right(strFile, 4)) = ".xml" AndAlso InStrRev(strFile, "\") > 0 Then strFile = strFile & Mid(strFile, InStrRev(strFile, "\"))
                Return CFavNode.Folder() & strFile
            End If
        End If

        ' A bookset, by name or by acronym
        If UBound(strParts) < 1 Then Exit Function
        For Each varName In objRepositories.GetAvailableProducts()
            If CStr(varName) <> MY_FAVORITES AndAlso (CFavNode.Decode(CStr(varName)) = CFavNode.Decode(strParts(0)) OrElse objRepositories.GetKBAcro(CStr(varName)) = strParts(0)) Then
                strSet = CStr(varName)
                Exit For
            End If
        Next
        If strSet = "" Then Exit Function
        objToc = CFavNode.LoadXml(objRepositories.GetKBLocationPath(strSet) & "KB_TOC.xml")
        If objToc Is Nothing Then Exit Function
        objBook = CFavNode.FindBook(objToc, strParts(1))
        If objBook Is Nothing OrElse objBook("Book_File") Is Nothing Then Exit Function
        strFolder = objRepositories.GetKBLocationPath(strSet)
        If Not objBook("Book_Folder") Is Nothing Then strFolder = strFolder & objBook("Book_Folder").InnerText & "\"
        strFile = strFolder & objBook("Book_File").InnerText
        strType = objBook("Book_File").GetAttribute("type")
        strBase = strFolder
        If objBook("Book_File").Attributes.Count = 0 AndAlso LCase(Right(strFile, 4)) = ".xml" Then
            ' A book XML: its own document is beside it, its headings' files under Docs\<Book_Path>\.
            objBookDoc = CFavNode.LoadXml(strFile)
            If objBookDoc Is Nothing Then Exit Function
            strFile = ""
            objNode = objBookDoc.SelectSingleNode("/Book_Master/Book/Book_File")
            If Not objNode Is Nothing Then strFile = strFolder & objNode.InnerText
            objNode = objBookDoc.SelectSingleNode("/Book_Master/Book/Book_Path")
            If Not objNode Is Nothing Then
                strServer = New CRegistry().GetKBServer()
                If Not (strServer.EndsWith("\") OrElse strServer.EndsWith("/")) Then strServer = strServer & "\"
                strBase = strServer & "Docs\" & objNode.InnerText & "\"
            End If
        End If
        ResolveLink = HeadingFile(objBookDoc, strParts, 2, strBase, strFile, strType)
    End Function

    ' The file of the heading that vstrParts(vintFirst...) names (H1, H2, ...) in the book XML,
    ' vstrBase before it and its BookMark after; a heading without a file takes its parent's,
    ' and no names give vstrBookFile. Headings may be nested or follow each other by level.
    ' rstrType is set to the type of the result. "" when a name is not found.
    Private Function HeadingFile(ByVal vobjBookDoc As XmlDocument, ByVal vstrParts() As String, ByVal vintFirst As Integer, ByVal vstrBase As String, ByVal vstrBookFile As String, ByRef rstrType As String) As String
        Dim intTarget As Integer = UBound(vstrParts) - vintFirst + 1
        Dim strFiles(intTarget) As String
        Dim strTypes(intTarget) As String
        Dim intMatched As Integer
        Dim intLevel As Integer
        Dim objHeading As XmlElement
        Dim objFile As XmlNode

        strFiles(0) = vstrBookFile
        strTypes(0) = rstrType
        HeadingFile = ""
        If intTarget = 0 Then Return vstrBookFile
        For Each objHeading In vobjBookDoc.SelectNodes("/Book_Master/Book_Headings//Heading")
            intLevel = CFavNode.LevelOf(objHeading)
            If intLevel < 1 Then Continue For
            If intLevel <= intMatched Then intMatched = intLevel - 1
            If intLevel = intMatched + 1 AndAlso CFavNode.NameIs(objHeading, vstrParts(vintFirst + intMatched)) Then
                intMatched = intLevel
                objFile = objHeading("HFile")
                If objFile Is Nothing OrElse Trim(objFile.InnerText) = "" Then
                    strFiles(intMatched) = strFiles(intMatched - 1)
                    strTypes(intMatched) = strTypes(intMatched - 1)
                Else
                    strFiles(intMatched) = vstrBase & objFile.InnerText
                    objFile = objHeading.SelectSingleNode("@BookMark|HName/@BookMark|HFile/@BookMark")
                    If Not objFile Is Nothing Then strFiles(intMatched) &= objFile.Value
                    strTypes(intMatched) = objHeading.GetAttribute("type")
                End If
                If intMatched = intTarget Then
                    rstrType = strTypes(intMatched)
                    Return strFiles(intMatched)
                End If
            End If
        Next
    End Function

End Class
