' Moves a favourite heading one level up (002 Promote).
Public Class CFavOCXPromoteNode

    ' The heading of vstrAcro goes one level up, last among its former parent's siblings, with
    ' everything below it. An H1 becomes a book (last in the contents, named as the heading, a
    ' new "FavN" acro); with headings below it, it gets a book XML of its own. False for a book.
    Public Function PromoteKBNode(ByVal vstrAcro As String) As Boolean
        Dim objNode As CFavNode
        Dim objBook As CFavNode
        Dim objHeading As XmlElement
        Dim objChild As XmlElement

        PromoteKBNode = False
        Try
            objNode = CFavNode.Find(vstrAcro)
            If objNode Is Nothing OrElse objNode.Level = 0 Then Exit Function
            objHeading = objNode.Heading
            If objNode.Level = 1 Then
                objBook = objNode.AddBook(objHeading("HName").InnerText, objHeading.GetAttribute("type"), objHeading("HFile").InnerText)
                If Not objHeading.SelectSingleNode("Heading") Is Nothing Then
                    objBook.MakeBookDoc()
                    For Each objChild In objHeading.SelectNodes("Heading")
                        CFavNode.ShiftLevels(objBook.Children().AppendChild(objBook.BookDoc.ImportNode(objChild, True)), -1)
                    Next
                    objBook.Save()
                End If
                objHeading.ParentNode.RemoveChild(objHeading)
            Else
                objHeading.ParentNode.ParentNode.AppendChild(objHeading)
                CFavNode.ShiftLevels(objHeading, -1)
            End If
            objNode.Save()
            PromoteKBNode = True
        Catch ex As Exception
            PromoteKBNode = False
        End Try
    End Function

End Class
