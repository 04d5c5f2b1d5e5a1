' The booksets installed on the KB server: <Server>\Docs\KB_Selection.xml lists them
' (KB_Selection_List/KBs/KB/KB_Name, with an AddDate attribute) and each has its folder
' <Server>\Docs\<name>\ holding its KB_TOC.xml.
Public Class CKBContentRepositories

    Public Const MY_FAVORITES As String = "My Favorites"
    Private Const KB_NAME_PATH As String = "KB_Selection_List/KBs/KB/KB_Name"
    Private Const LINK_SEPARATOR As String = "@kb@"

    ' <Server>\Docs\ with the server of CRegistry.GetKBServer.
    Private Function DocsFolder() As String
        Dim strServer As String
        strServer = New CRegistry().GetKBServer()
        If Len(strServer) > 0 AndAlso Not (strServer.EndsWith("\") OrElse strServer.EndsWith("/")) Then strServer = strServer & "\"
        DocsFolder = strServer & "Docs\"
    End Function

    ' The KB_Name elements of KB_Selection.xml in file order; none when it is missing or unreadable.
    Private Function SelectionNames() As XmlNodeList
        Dim objDoc As New XmlDocument
        Dim strFile As String
        SelectionNames = Nothing
        Try
            strFile = DocsFolder() & "KB_Selection.xml"
            If Not File.Exists(strFile) Then Exit Function
            objDoc.XmlResolver = Nothing
            objDoc.Load(strFile)
            SelectionNames = objDoc.SelectNodes(KB_NAME_PATH)
        Catch ex As Exception
            SelectionNames = Nothing
        End Try
    End Function

    ' "My Favorites" first, then every bookset of KB_Selection.xml in its order (1-based).
    Public Function GetAvailableProducts() As Collection
        Dim objNode As XmlNode
        Dim objNames As XmlNodeList
        GetAvailableProducts = New Collection
        GetAvailableProducts.Add(MY_FAVORITES)
        objNames = SelectionNames()
        If objNames Is Nothing Then Exit Function
        For Each objNode In objNames
            GetAvailableProducts.Add(objNode.InnerText)
        Next
    End Function

    ' The AddDate attribute of the bookset's KB_Name; "" when none.
    Public Function GetKBSelectionAddDate(ByVal vstrKBName As String) As String
        Dim objNode As XmlNode
        Dim objNames As XmlNodeList
        GetKBSelectionAddDate = ""
        objNames = SelectionNames()
        If objNames Is Nothing Then Exit Function
        For Each objNode In objNames
            If objNode.InnerText = vstrKBName Then
                If Not objNode.Attributes("AddDate") Is Nothing Then GetKBSelectionAddDate = objNode.Attributes("AddDate").Value
                Exit Function
            End If
        Next
    End Function

    ' <Server>\Docs\<name>\ with a trailing separator.
    Public Function GetKBLocationPath(ByVal vstrKBName As String) As String
        GetKBLocationPath = DocsFolder() & vstrKBName & "\"
    End Function

    ' The bookset's acronym. Nothing else records where it is kept: it is taken from
    ' KB_Master/KB/KB_ID of the bookset's KB_TOC.xml. "" when there is none.
    Public Function GetKBAcro(ByVal vstrKBName As String) As String
        Dim objDoc As New XmlDocument
        Dim objNode As XmlNode
        Dim strFile As String
        GetKBAcro = ""
        Try
            strFile = GetKBLocationPath(vstrKBName) & "KB_TOC.xml"
            If Not File.Exists(strFile) Then Exit Function
            objDoc.XmlResolver = Nothing
            objDoc.Load(strFile)
            objNode = objDoc.SelectSingleNode("KB_Master/KB/KB_ID")
            If Not objNode Is Nothing Then GetKBAcro = Trim(objNode.InnerText)
        Catch ex As Exception
            GetKBAcro = ""
        End Try
    End Function

    ' "Set@kb@Book@kb@..." with the leading bookset name replaced by its acronym
    ' ("KBT@kb@Book@kb@..."); unchanged when the bookset has no acronym.
    Public Function replaceWithAcro(ByVal vstrFullLink As String) As String
        Dim strSet As String
        Dim strAcro As String
        Dim intPos As Integer
        replaceWithAcro = vstrFullLink
        If Len(vstrFullLink) = 0 Then Exit Function
        intPos = InStr(1, vstrFullLink, LINK_SEPARATOR, CompareMethod.Text)
        If intPos > 0 Then strSet = Left(vstrFullLink, intPos - 1) Else strSet = vstrFullLink
        If Len(strSet) = 0 Then Exit Function
        strAcro = GetKBAcro(strSet)
        If Len(strAcro) > 0 Then replaceWithAcro = strAcro & Mid(vstrFullLink, Len(strSet) + 1)
    End Function

End Class
