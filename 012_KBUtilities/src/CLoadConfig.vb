' The per-user Preferences/Configuration file: one plain XML file,
'   <Application Data>\KB\KB_Preferences.xml
' (Windows: %APPDATA%\KB; Mono: $XDG_CONFIG_HOME/KB or ~/.config/KB), shaped as
'   <KB_Preferences>
'     <Options><FontType>Tahoma</FontType>...</Options>
'     <Content><HideKB><Item>Set A</Item>...</HideKB>...</Content>
'   </KB_Preferences>
' one element per section (COptions, CContent, CFavorites ...) and one child per setting; a list
' setting keeps one <Item> per entry. A setting that is absent gives its default. Each read loads
' the file afresh and each write saves it at once, so every instance sees the others' changes.
' A new setting needs no change here: call GetValue/SetValue (or GetList/SetList) with its own
' section and name.
Public Class CLoadConfig

    Private Const ROOT_NAME As String = "KB_Preferences"
    Private Const ITEM_NAME As String = "Item"
    Private Shared ReadOnly mobjLock As New Object

    ' The full path of the preferences file.
    Public Shared ReadOnly Property FileName() As String
        Get
            FileName = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "KB"), "KB_Preferences.xml")
        End Get
    End Property

    ' The stored text of vstrSection/vstrName, or vstrDefault when it is absent or the file
    ' cannot be read.
    Public Shared Function GetValue(ByVal vstrSection As String, ByVal vstrName As String, ByVal vstrDefault As String) As String
        Dim objNode As XmlNode
        GetValue = vstrDefault
        Try
            objNode = Load().SelectSingleNode(ROOT_NAME & "/" & vstrSection & "/" & vstrName)
            If Not objNode Is Nothing Then GetValue = objNode.InnerText
        Catch ex As Exception
            GetValue = vstrDefault
        End Try
    End Function

    ' The stored Boolean of vstrSection/vstrName, or vblnDefault when it is absent or not one.
    Public Shared Function GetBoolean(ByVal vstrSection As String, ByVal vstrName As String, ByVal vblnDefault As Boolean) As Boolean
        If Not Boolean.TryParse(GetValue(vstrSection, vstrName, ""), GetBoolean) Then GetBoolean = vblnDefault
    End Function

    ' The stored Integer of vstrSection/vstrName, or vintDefault when it is absent or not one.
    Public Shared Function GetInteger(ByVal vstrSection As String, ByVal vstrName As String, ByVal vintDefault As Integer) As Integer
        If Not Integer.TryParse(GetValue(vstrSection, vstrName, ""), GetInteger) Then GetInteger = vintDefault
    End Function

    ' Stores vstrValue as vstrSection/vstrName and saves the file.
    Public Shared Sub SetValue(ByVal vstrSection As String, ByVal vstrName As String, ByVal vstrValue As String)
        Dim objDoc As XmlDocument
        SyncLock mobjLock
            objDoc = Load()
            SettingNode(objDoc, vstrSection, vstrName).InnerText = vstrValue
            Save(objDoc)
        End SyncLock
    End Sub

    ' The stored entries of a list setting as a 1-based Collection of strings; an empty
    ' Collection when there are none.
    Public Shared Function GetList(ByVal vstrSection As String, ByVal vstrName As String) As Collection
        Dim objNode As XmlNode
        GetList = New Collection
        Try
            For Each objNode In Load().SelectNodes(ROOT_NAME & "/" & vstrSection & "/" & vstrName & "/" & ITEM_NAME)
                GetList.Add(objNode.InnerText)
            Next
        Catch ex As Exception
            GetList = New Collection
        End Try
    End Function

    ' Replaces the entries of a list setting with those of vcolItems (Nothing clears it) and
    ' saves the file.
    Public Shared Sub SetList(ByVal vstrSection As String, ByVal vstrName As String, ByVal vcolItems As Collection)
        Dim objDoc As XmlDocument
        Dim objList As XmlNode
        Dim objItem As Object
        SyncLock mobjLock
            objDoc = Load()
            objList = SettingNode(objDoc, vstrSection, vstrName)
            objList.RemoveAll()
            If Not vcolItems Is Nothing Then
                For Each objItem In vcolItems
                    objList.AppendChild(objDoc.CreateElement(ITEM_NAME)).InnerText = CStr(objItem)
                Next
            End If
            Save(objDoc)
        End SyncLock
    End Sub

    ' The file as a document; an empty one when it is missing or unreadable.
    Private Shared Function Load() As XmlDocument
        Dim objDoc As New XmlDocument
        objDoc.XmlResolver = Nothing
        SyncLock mobjLock
            Try
                If File.Exists(FileName) Then objDoc.Load(FileName)
            Catch ex As Exception
                objDoc = New XmlDocument
            End Try
        End SyncLock
        If objDoc.DocumentElement Is Nothing OrElse objDoc.DocumentElement.Name <> ROOT_NAME Then
            objDoc = New XmlDocument
            objDoc.AppendChild(objDoc.CreateElement(ROOT_NAME))
        End If
        Load = objDoc
    End Function

    ' The element of vstrSection/vstrName, made when missing.
    Private Shared Function SettingNode(ByVal vobjDoc As XmlDocument, ByVal vstrSection As String, ByVal vstrName As String) As XmlNode
        Dim objSection As XmlNode
        objSection = vobjDoc.DocumentElement.SelectSingleNode(vstrSection)
        If objSection Is Nothing Then objSection = vobjDoc.DocumentElement.AppendChild(vobjDoc.CreateElement(vstrSection))
        SettingNode = objSection.SelectSingleNode(vstrName)
        If SettingNode Is Nothing Then SettingNode = objSection.AppendChild(vobjDoc.CreateElement(vstrName))
    End Function

    Private Shared Sub Save(ByVal vobjDoc As XmlDocument)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        vobjDoc.Save(FileName)
    End Sub

End Class
