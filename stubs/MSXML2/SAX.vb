' Stands in for MSXML 4.0 (msxml4.dll, type library MSXML2): the SAX reader, the attribute
' list and the XML writer the parts call. The reader parses with System.Xml's XmlReader; the
' writer builds the text itself.

Public Interface IVBSAXLocator
    ReadOnly Property systemId() As String
End Interface

Public Interface IVBSAXAttributes
    ReadOnly Property length() As Integer
    Function getQName(ByVal nIndex As Integer) As String
    Function getValue(ByVal nIndex As Integer) As String
    Function getValueFromQName(ByVal strQName As String) As String
End Interface

Public Interface IVBSAXContentHandler
    WriteOnly Property documentLocator() As IVBSAXLocator
    Sub startDocument()
    Sub endDocument()
    Sub startPrefixMapping(ByRef strPrefix As String, ByRef strURI As String)
    Sub endPrefixMapping(ByRef strPrefix As String)
    Sub startElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As IVBSAXAttributes)
    Sub endElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String)
    Sub characters(ByRef strChars As String)
    Sub ignorableWhitespace(ByRef strChars As String)
    Sub processingInstruction(ByRef strTarget As String, ByRef strData As String)
    Sub skippedEntity(ByRef strName As String)
End Interface

' comment takes its text ByVal: callers pass Today, whose setter a ByRef copy-back would call.
Public Interface IVBSAXLexicalHandler
    Sub comment(ByVal strChars As String)
End Interface

' An ordered attribute list; each entry holds URI, local name, qualified name, type and value.
Public Class SAXAttributes40
    Implements IVBSAXAttributes

    Private ReadOnly mcolItems As New List(Of String())

    Public Sub addAttribute(ByVal strURI As String, ByVal strLocalName As String, ByVal strQName As String, ByVal strType As String, ByVal strValue As String)
        mcolItems.Add(New String() {strURI, strLocalName, strQName, strType, strValue})
    End Sub

    Public Sub clear()
        mcolItems.Clear()
    End Sub

    ' The attributes after nIndex move down by one.
    Public Sub removeAttribute(ByVal nIndex As Integer)
        mcolItems.RemoveAt(nIndex)
    End Sub

    Public ReadOnly Property length() As Integer Implements IVBSAXAttributes.length
        Get
            Return mcolItems.Count
        End Get
    End Property

    Public Function getQName(ByVal nIndex As Integer) As String Implements IVBSAXAttributes.getQName
        Return mcolItems(nIndex)(2)
    End Function

    ' Raises when there is no attribute at nIndex.
    Public Function getValue(ByVal nIndex As Integer) As String Implements IVBSAXAttributes.getValue
        Return mcolItems(nIndex)(4)
    End Function

    ' Raises when no attribute has that name.
    Public Function getValueFromQName(ByVal strQName As String) As String Implements IVBSAXAttributes.getValueFromQName
        For Each arrItem As String() In mcolItems
            If arrItem(2) = strQName Then Return arrItem(4)
        Next
        Throw New ArgumentException("Attribute not found: " & strQName)
    End Function
End Class

Public Class SAXAttributes40Class
    Inherits SAXAttributes40
End Class

' Where the parse is: the URL of the document.
Friend Class SAXLocator
    Implements IVBSAXLocator

    Private ReadOnly mstrSystemId As String

    Friend Sub New(ByVal vstrSystemId As String)
        mstrSystemId = vstrSystemId
    End Sub

    Public ReadOnly Property systemId() As String Implements IVBSAXLocator.systemId
        Get
            Return mstrSystemId
        End Get
    End Property
End Class

' Parses a document and reports it to the content handler, in document order.
Public Class SAXXMLReader40
    Public Property contentHandler() As IVBSAXContentHandler

    ' strURL is a path (backslashes allowed) or a URL. A parse error is raised.
    Public Sub parseURL(ByVal strURL As String)
        Dim strPath As String = DOMDocument40.mstrNativePath(strURL)
        Dim strSystemId As String
        Dim objAttributes As New SAXAttributes40()
        Dim objSettings As New XmlReaderSettings()
        Dim strURI, strLocal, strQName, strText As String
        Dim bEmpty As Boolean

        If strPath.Contains("://") Then strSystemId = strPath Else strSystemId = New Uri(Path.GetFullPath(strPath)).AbsoluteUri
        objSettings.DtdProcessing = DtdProcessing.Parse
        objSettings.XmlResolver = Nothing
        Using objReader As XmlReader = XmlReader.Create(strPath, objSettings)
            contentHandler.documentLocator = New SAXLocator(strSystemId)
            contentHandler.startDocument()
            Do While objReader.Read()
                Select Case objReader.NodeType
                    Case XmlNodeType.Element
                        strURI = objReader.NamespaceURI
                        strLocal = objReader.LocalName
                        strQName = objReader.Name
                        bEmpty = objReader.IsEmptyElement
                        objAttributes.clear()
                        Do While objReader.MoveToNextAttribute()
                            ' Namespace declarations are not reported as attributes.
                            If objReader.Prefix <> "xmlns" And objReader.Name <> "xmlns" Then
                                objAttributes.addAttribute(objReader.NamespaceURI, objReader.LocalName, objReader.Name, "CDATA", objReader.Value)
                            End If
                        Loop
                        contentHandler.startElement(strURI, strLocal, strQName, objAttributes)
                        If bEmpty Then contentHandler.endElement(strURI, strLocal, strQName)
                    Case XmlNodeType.EndElement
                        strURI = objReader.NamespaceURI
                        strLocal = objReader.LocalName
                        strQName = objReader.Name
                        contentHandler.endElement(strURI, strLocal, strQName)
                    Case XmlNodeType.Text, XmlNodeType.CDATA, XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace
                        ' Only text inside the root element is content.
                        If objReader.Depth > 0 Then
                            strText = objReader.Value
                            contentHandler.characters(strText)
                        End If
                    Case XmlNodeType.ProcessingInstruction
                        strQName = objReader.Name
                        strText = objReader.Value
                        contentHandler.processingInstruction(strQName, strText)
                End Select
            Loop
            contentHandler.endDocument()
        End Using
    End Sub
End Class

' Writes the SAX events it is given as XML text, kept in output. Text and attribute values are
' escaped; with indent each element starts on a new line, indented by a tab per level, unless
' it sits in text.
Public Class MXXMLWriter40
    Implements IVBSAXContentHandler, IVBSAXLexicalHandler

    Private ReadOnly mobjText As New StringBuilder()
    ' Per open element: whether it holds child elements (1) or text (2).
    Private ReadOnly mcolContent As New List(Of Integer)
    Private mbTagOpen As Boolean

    Public Property indent() As Boolean
    Public Property omitXMLDeclaration() As Boolean

    ' The text written so far.
    Public ReadOnly Property output() As String
        Get
            Return mobjText.ToString()
        End Get
    End Property

    Private Shared Function mstrEscape(ByVal vstrText As String, ByVal vbAttribute As Boolean) As String
        vstrText = vstrText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        If vbAttribute Then vstrText = vstrText.Replace("""", "&quot;")
        Return vstrText
    End Function

    ' Ends a start tag that is still open.
    Private Sub mCloseTag()
        If mbTagOpen Then mobjText.Append(">")
        mbTagOpen = False
    End Sub

    ' A new line and the indent of the current level, where indenting applies.
    Private Sub mNewLine()
        If Not indent Or mobjText.Length = 0 Then Exit Sub
        If mcolContent.Count > 0 AndAlso mcolContent(mcolContent.Count - 1) = 2 Then Exit Sub
        mobjText.Append(vbCrLf).Append(ControlChars.Tab, mcolContent.Count)
    End Sub

    Public WriteOnly Property documentLocator() As IVBSAXLocator Implements IVBSAXContentHandler.documentLocator
        Set(ByVal Value As IVBSAXLocator)
        End Set
    End Property

    Public Sub startDocument() Implements IVBSAXContentHandler.startDocument
        If Not omitXMLDeclaration Then mobjText.Append("<?xml version=""1.0"" encoding=""UTF-16"" standalone=""no""?>")
    End Sub

    Public Sub endDocument() Implements IVBSAXContentHandler.endDocument
        mCloseTag()
    End Sub

    Public Sub startPrefixMapping(ByRef strPrefix As String, ByRef strURI As String) Implements IVBSAXContentHandler.startPrefixMapping
    End Sub

    Public Sub endPrefixMapping(ByRef strPrefix As String) Implements IVBSAXContentHandler.endPrefixMapping
    End Sub

    Public Sub startElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As IVBSAXAttributes) Implements IVBSAXContentHandler.startElement
        Dim i As Integer
        mCloseTag()
        mNewLine()
        If mcolContent.Count > 0 AndAlso mcolContent(mcolContent.Count - 1) = 0 Then mcolContent(mcolContent.Count - 1) = 1
        mobjText.Append("<").Append(strQName)
        If oAttributes IsNot Nothing Then
            For i = 0 To oAttributes.length - 1
                mobjText.Append(" ").Append(oAttributes.getQName(i)).Append("=""").Append(mstrEscape(oAttributes.getValue(i), True)).Append("""")
            Next
        End If
        mcolContent.Add(0)
        mbTagOpen = True
    End Sub

    Public Sub endElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String) Implements IVBSAXContentHandler.endElement
        Dim intContent As Integer = mcolContent(mcolContent.Count - 1)
        mcolContent.RemoveAt(mcolContent.Count - 1)
        If mbTagOpen Then
            ' An element with nothing in it is written as an empty tag.
            mobjText.Append("/>")
            mbTagOpen = False
        Else
            If intContent = 1 Then mNewLine()
            mobjText.Append("</").Append(strQName).Append(">")
        End If
    End Sub

    Public Sub characters(ByRef strChars As String) Implements IVBSAXContentHandler.characters
        mCloseTag()
        If mcolContent.Count > 0 Then mcolContent(mcolContent.Count - 1) = 2
        mobjText.Append(mstrEscape(strChars, False))
    End Sub

    Public Sub ignorableWhitespace(ByRef strChars As String) Implements IVBSAXContentHandler.ignorableWhitespace
        characters(strChars)
    End Sub

    Public Sub processingInstruction(ByRef strTarget As String, ByRef strData As String) Implements IVBSAXContentHandler.processingInstruction
        mCloseTag()
        mNewLine()
        mobjText.Append("<?").Append(strTarget).Append(" ").Append(strData).Append("?>")
    End Sub

    Public Sub skippedEntity(ByRef strName As String) Implements IVBSAXContentHandler.skippedEntity
    End Sub

    Public Sub comment(ByVal strChars As String) Implements IVBSAXLexicalHandler.comment
        mCloseTag()
        mNewLine()
        mobjText.Append("<!--").Append(strChars).Append("-->")
    End Sub
End Class

Public Class MXXMLWriter40Class
    Inherits MXXMLWriter40
End Class
