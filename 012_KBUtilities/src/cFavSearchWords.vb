' The favourites' own search index, in <Favorites>\Search_Words\ and in the shapes 003's indexer
' writes for a bookset, so the Search tab reads both alike:
'   KB_Titles.xml    <FileTitlesLink><FT F="file" T="title" L="link"/></FileTitlesLink>
'   KB_Master.XML    <KeyWords t_words="n"><Keyword word="w"/></KeyWords>
'   <folder>\<NAME>.xml  <SearchList><SrchItem word="w" t_hits="n">
'                          <ItemNode type="ext" t_hits="1">file</ItemNode></SrchItem></SearchList>
' where folder and NAME follow clsWordRetriever.mstrGenerateFileName. For a favourite, "file" is
' its document path as the favourites store it and "link" its acro ("Fav3@kb@Spec").
Public Class cFavSearchWords

    ' The title of a newly added favourite.
    Public Sub AddTitle(ByVal vstrDocPath As String, ByVal vstrDocName As String, ByVal vstrAcro As String)
        Dim objDoc As XmlDocument
        Dim objTitle As XmlElement
        Try
            objDoc = OpenIndex("KB_Titles.xml", "FileTitlesLink")
            objTitle = objDoc.CreateElement("FT")
            objTitle.SetAttribute("F", vstrDocPath)
            objTitle.SetAttribute("T", vstrDocName)
            objTitle.SetAttribute("L", vstrAcro)
            objDoc.DocumentElement.AppendChild(objTitle)
            CFavNode.SaveXml(objDoc, IndexFolder() & "KB_Titles.xml")
        Catch ex As Exception
        End Try
    End Sub

    ' Titles linked to vstrOldAcro, or to a node below it, are linked to vstrNewAcro instead;
    ' with vstrNewName (escaped) the title of vstrOldAcro itself becomes that name.
    ' vobjUnused: the callers always pass Nothing.
    Public Sub UpdateTitles(ByVal vstrOldAcro As String, ByVal vstrNewAcro As String, ByVal vobjUnused As Object, ByVal vstrNewName As String)
        Dim objDoc As XmlDocument
        Dim objTitle As XmlElement
        Dim strOld As String
        Dim strLink As String
        Try
            objDoc = CFavNode.LoadXml(IndexFolder() & "KB_Titles.xml")
            If objDoc Is Nothing OrElse Len(vstrOldAcro) = 0 Then Exit Sub
            strOld = CFavNode.Decode(vstrOldAcro)
            For Each objTitle In objDoc.SelectNodes("/FileTitlesLink/FT")
                strLink = CFavNode.Decode(objTitle.GetAttribute("L"))
                If strLink = strOld Then
                    objTitle.SetAttribute("L", vstrNewAcro)
                    If Not vstrNewName Is Nothing Then objTitle.SetAttribute("T", CFavNode.Decode(vstrNewName))
                ElseIf strLink.StartsWith(strOld & CFavNode.SEPARATOR) Then
                    objTitle.SetAttribute("L", vstrNewAcro & Mid(strLink, Len(strOld) + 1))
                End If
            Next
            CFavNode.SaveXml(objDoc, IndexFolder() & "KB_Titles.xml")
        Catch ex As Exception
        End Try
    End Sub

    ' Indexes the document under each keyword; Nothing and blank items are skipped.
    Public Sub AddFavSearchWords(ByVal vstrKeyWords() As String, ByVal vstrDocPath As String)
        Dim strWord As String
        Try
            For Each strWord In vstrKeyWords
                If Not strWord Is Nothing AndAlso Trim(strWord) <> "" Then AddWord(Replace(Trim(strWord), "?", ""), vstrDocPath)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddWord(ByVal vstrWord As String, ByVal vstrDocPath As String)
        Dim objDoc As XmlDocument
        Dim objMaster As XmlDocument
        Dim objItem As XmlElement
        Dim objFile As XmlElement
        Dim objNode As XmlElement
        Dim strFile As String = WordFile(vstrWord)
        Dim strEscaped As String

        ' As clsTextToXML writes them: the word escaped once more in SrchItem, plain in Keyword.
        strEscaped = Replace(Replace(Replace(Replace(Replace(vstrWord, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), Chr(34), "&quot;"), "'", "&apos;")
        Directory.CreateDirectory(IndexFolder() & Left(strFile, InStr(strFile, "\")))
        objDoc = OpenIndex(strFile, "SearchList")
        For Each objNode In objDoc.DocumentElement.SelectNodes("SrchItem")
            If objNode.GetAttribute("word") = strEscaped Then objItem = objNode
        Next
        If objItem Is Nothing Then
            objItem = CType(objDoc.DocumentElement.AppendChild(objDoc.CreateElement("SrchItem")), XmlElement)
            objItem.SetAttribute("word", strEscaped)
            objItem.SetAttribute("t_hits", "0")
        End If
        For Each objNode In objItem.SelectNodes("ItemNode")
            If objNode.InnerText = vstrDocPath Then Exit Sub
        Next
        objFile = CType(objItem.AppendChild(objDoc.CreateElement("ItemNode")), XmlElement)
        objFile.SetAttribute("type", Mid(vstrDocPath, InStrRev(vstrDocPath, ".") + 1))
        objFile.SetAttribute("t_hits", "1")
        objFile.InnerText = vstrDocPath
        objItem.SetAttribute("t_hits", CStr(Val(objItem.GetAttribute("t_hits")) + 1))
        CFavNode.SaveXml(objDoc, IndexFolder() & strFile)

        objMaster = OpenIndex("KB_Master.XML", "KeyWords")
        objItem = Nothing
        For Each objNode In objMaster.DocumentElement.SelectNodes("Keyword")
            If StrComp(objNode.GetAttribute("word"), vstrWord, CompareMethod.Text) = 0 Then objItem = objNode
        Next
        If objItem Is Nothing Then CType(objMaster.DocumentElement.AppendChild(objMaster.CreateElement("Keyword")), XmlElement).SetAttribute("word", vstrWord)
        ' One per keyword per file, as the indexer counts it.
        objMaster.DocumentElement.SetAttribute("t_words", CStr(Val(objMaster.DocumentElement.GetAttribute("t_words")) + 1))
        CFavNode.SaveXml(objMaster, IndexFolder() & "KB_Master.XML")
    End Sub

    ' "<folder>\<NAME>.xml" of a word, by clsWordRetriever's rules for English: folder = the
    ' upper-cased first letter, "_Num" for a digit, "_Spec" otherwise; NAME = "MISC" for a first
    ' character among the server's delimiters (Docs\KB_Delimiter.xml) or "<" ">", the first letter
    ' for a one-character word, the first two letters, or the digit and "(X)".
    Public Function WordFile(ByVal vstrWord As String) As String
        Dim strFirst As String = UCase(Left(vstrWord, 1))
        Dim strSecond As String = UCase(Mid(vstrWord, 2, 1))
        Dim strFolder As String
        Dim strName As String

        If strFirst Like "[A-Z]" Then
            strFolder = strFirst
        ElseIf strFirst Like "#" Then
            strFolder = "_Num"
        Else
            strFolder = "_Spec"
        End If
        If IsDelimiter(strFirst) Then
            strName = "MISC"
        ElseIf Len(vstrWord) = 1 Then
            strName = strFirst
        ElseIf Not strFirst Like "#" Then
            If strSecond Like "[A-Z]" Then strName = strFirst & strSecond Else strName = strFirst
        Else
            strName = strFirst & "(X)"
        End If
        WordFile = strFolder & "\" & strName & ".xml"
    End Function

    Private Function IsDelimiter(ByVal vstrChar As String) As Boolean
        Dim objDoc As XmlDocument
        Dim objItem As XmlNode
        Dim strServer As String
        Try
            strServer = New CRegistry().GetKBServer()
            If Not (strServer.EndsWith("\") OrElse strServer.EndsWith("/")) Then strServer = strServer & "\"
            objDoc = CFavNode.LoadXml(strServer & "Docs\KB_Delimiter.xml")
            If objDoc Is Nothing Then Return False
            If vstrChar = "<" OrElse vstrChar = ">" Then Return True
            For Each objItem In objDoc.SelectNodes("ITEMS/ENU/DELIMITER/Item|ITEMS/GENERAL/DELIMITER/Item")
                If StrComp(Trim(objItem.InnerText), vstrChar) = 0 Then Return True
            Next
        Catch ex As Exception
            IsDelimiter = False
        End Try
    End Function

    Private Function IndexFolder() As String
        IndexFolder = CFavNode.Folder() & "Search_Words\"
    End Function

    ' An index file of the favourites, or a new one with its root (utf-16 as the indexer's).
    Private Function OpenIndex(ByVal vstrFile As String, ByVal vstrRoot As String) As XmlDocument
        OpenIndex = CFavNode.LoadXml(IndexFolder() & vstrFile)
        If Not OpenIndex Is Nothing Then Exit Function
        Directory.CreateDirectory(IndexFolder())
        OpenIndex = New XmlDocument
        OpenIndex.AppendChild(OpenIndex.CreateXmlDeclaration("1.0", "utf-16", Nothing))
        OpenIndex.AppendChild(OpenIndex.CreateElement(vstrRoot))
    End Function

End Class
