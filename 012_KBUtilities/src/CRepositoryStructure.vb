' The structure of one bookset as its KB_TOC.xml lists it.
Public Class CRepositoryStructure

    ' Every KB_Master/KB_Books/Book/Book_Acro of the bookset's KB_TOC.xml in file order,
    ' 0-based; an empty array (never Nothing) when there are none or the file cannot be read.
    Public Function GetAllBookAcros(ByVal vstrKBName As String) As String()
        Dim objDoc As New XmlDocument
        Dim objNode As XmlNode
        Dim lstAcros As New System.Collections.Generic.List(Of String)
        Dim strFile As String
        Try
            strFile = New CKBContentRepositories().GetKBLocationPath(vstrKBName) & "KB_TOC.xml"
            If File.Exists(strFile) Then
                objDoc.XmlResolver = Nothing
                objDoc.Load(strFile)
                For Each objNode In objDoc.SelectNodes("KB_Master/KB_Books/Book/Book_Acro")
                    lstAcros.Add(objNode.InnerText)
                Next
            End If
        Catch ex As Exception
            lstAcros.Clear()
        End Try
        GetAllBookAcros = lstAcros.ToArray()
    End Function

End Class
