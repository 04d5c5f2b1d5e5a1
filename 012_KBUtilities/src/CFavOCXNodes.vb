' Moves a favourite book or heading among its siblings (002 Move Up / Move Down).
Public Class CFavOCXNodes

    ' Swaps the node of vstrAcro with its previous sibling; False when it is the first.
    Public Function moveUPKBNode(ByVal vstrAcro As String) As Boolean
        moveUPKBNode = MoveNode(vstrAcro, True)
    End Function

    ' Swaps the node of vstrAcro with its next sibling; False when it is the last.
    Public Function moveDownKBNode(ByVal vstrAcro As String) As Boolean
        moveDownKBNode = MoveNode(vstrAcro, False)
    End Function

    Private Function MoveNode(ByVal vstrAcro As String, ByVal vbUp As Boolean) As Boolean
        Dim objNode As CFavNode
        Dim objOther As XmlElement

        MoveNode = False
        Try
            objNode = CFavNode.Find(vstrAcro)
            If objNode Is Nothing Then Exit Function
            objOther = CFavNode.Sibling(objNode.Element(), vbUp)
            If objOther Is Nothing Then Exit Function
            If vbUp Then
                objOther.ParentNode.InsertBefore(objNode.Element(), objOther)
            Else
                objOther.ParentNode.InsertAfter(objNode.Element(), objOther)
            End If
            objNode.Save()
            MoveNode = True
        Catch ex As Exception
            MoveNode = False
        End Try
    End Function

End Class
