' Moves a favourite book or heading one level down (002 Demote).
Public Class CFavOCXDemoteNode

    ' The node of vstrAcro goes under its previous sibling as its last child, one level down,
    ' with everything below it. A book becomes an H1 of the previous book (which gets a book XML
    ' if it was a single document); its own book XML is removed. False without a previous
    ' sibling or when a heading would go below H3.
    Public Function DemoteKBNode(ByVal vstrAcro As String) As Boolean
        Dim objNode As CFavNode
        Dim objPrevious As New CFavNode
        Dim objFile As XmlElement
        Dim objHeading As XmlElement
        Dim objChild As XmlElement
        Dim strBookFile As String = ""

        DemoteKBNode = False
        Try
            objNode = CFavNode.Find(vstrAcro)
            If objNode Is Nothing Then Exit Function
            If CFavNode.Sibling(objNode.Element(), True) Is Nothing Then Exit Function
            If objNode.Level > 0 Then
                If CFavNode.DeepestLevel(objNode.Heading) >= 3 Then Exit Function
                CFavNode.Sibling(objNode.Heading, True).AppendChild(objNode.Heading)
                CFavNode.ShiftLevels(objNode.Heading, 1)
                objNode.Save()
                Return True
            End If

            objFile = objNode.Book("Book_File")
            If objNode.LoadBookDoc() Then
                If CFavNode.DeepestLevel(objNode.Children()) >= 3 Then Exit Function
                strBookFile = CFavNode.Folder() & objFile.InnerText
                objFile = CType(objNode.BookDoc.SelectSingleNode("/Book_Master/Book/Book_File"), XmlElement)
            End If
            objPrevious.TocDoc = objNode.TocDoc
            objPrevious.Book = CFavNode.Sibling(objNode.Book, True)
            If Not objPrevious.MakeBookDoc() Then Exit Function
            objHeading = objPrevious.AddHeading(objPrevious.Children(), 1, objNode.Book("Book_Name").InnerText, objFile.GetAttribute("type"), objFile.InnerText)
            If Not objNode.BookDoc Is Nothing Then
                For Each objChild In objNode.Children().SelectNodes("Heading")
                    CFavNode.ShiftLevels(objHeading.AppendChild(objPrevious.BookDoc.ImportNode(objChild, True)), 1)
                Next
            End If
            objNode.Book.ParentNode.RemoveChild(objNode.Book)
            objPrevious.Save()
            If strBookFile <> "" AndAlso File.Exists(strBookFile) Then File.Delete(strBookFile)
            DemoteKBNode = True
        Catch ex As Exception
            DemoteKBNode = False
        End Try
    End Function

End Class
