' Stands in for MSXML 4.0 (msxml4.dll, type library MSXML2): the DOM document, node and node
' list members the parts call. The work is done by System.Xml (XmlDocument, XPath and
' XslCompiledTransform); each MSXML node is a thin wrapper round a System.Xml node.

Public Interface IXMLDOMNode
    Property text() As String
    ReadOnly Property parentNode() As IXMLDOMNode
    ReadOnly Property nextSibling() As IXMLDOMNode
    ReadOnly Property attributes() As IXMLDOMNamedNodeMap
    Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
    Function insertBefore(ByVal newChild As IXMLDOMNode, ByVal refChild As Object) As IXMLDOMNode
    Function removeChild(ByVal childNode As IXMLDOMNode) As IXMLDOMNode
End Interface

Public Interface IXMLDOMAttribute
    Inherits IXMLDOMNode
End Interface

Public Interface IXMLDOMNamedNodeMap
    Function item(ByVal index As Integer) As IXMLDOMNode
End Interface

Public Interface IXMLDOMNodeList
    Inherits IEnumerable
    Function item(ByVal index As Integer) As IXMLDOMNode
    ReadOnly Property length() As Integer
End Interface

' A node of a document: wraps the System.Xml node.
Public Class XMLDOMNode
    Implements IXMLDOMNode

    Friend ReadOnly mobjNode As XmlNode

    Friend Sub New(ByVal vobjNode As XmlNode)
        mobjNode = vobjNode
    End Sub

    ' The wrapper of a System.Xml node; Nothing stays Nothing, an attribute is an IXMLDOMAttribute.
    Friend Shared Function Wrap(ByVal vobjNode As XmlNode) As IXMLDOMNode
        If vobjNode Is Nothing Then Return Nothing
        If TypeOf vobjNode Is XmlAttribute Then Return New XMLDOMAttribute(vobjNode)
        Return New XMLDOMNode(vobjNode)
    End Function

    ' The System.Xml node behind a wrapper, imported into this node's document when it comes
    ' from another one.
    Private Function mobjOwnNode(ByVal vobjNode As IXMLDOMNode) As XmlNode
        Dim objNode As XmlNode = DirectCast(vobjNode, XMLDOMNode).mobjNode
        Dim objDoc As XmlDocument = If(TypeOf mobjNode Is XmlDocument, DirectCast(mobjNode, XmlDocument), mobjNode.OwnerDocument)
        If objNode.OwnerDocument IsNot objDoc Then objNode = objDoc.ImportNode(objNode, True)
        Return objNode
    End Function

    Public Property text() As String Implements IXMLDOMNode.text
        Get
            Return mobjNode.InnerText
        End Get
        Set(ByVal Value As String)
            mobjNode.InnerText = Value
        End Set
    End Property

    Public ReadOnly Property parentNode() As IXMLDOMNode Implements IXMLDOMNode.parentNode
        Get
            If TypeOf mobjNode Is XmlAttribute Then Return Nothing
            Return Wrap(mobjNode.ParentNode)
        End Get
    End Property

    Public ReadOnly Property nextSibling() As IXMLDOMNode Implements IXMLDOMNode.nextSibling
        Get
            Return Wrap(mobjNode.NextSibling)
        End Get
    End Property

    Public ReadOnly Property attributes() As IXMLDOMNamedNodeMap Implements IXMLDOMNode.attributes
        Get
            If mobjNode.Attributes Is Nothing Then Return Nothing
            Return New XMLDOMNamedNodeMap(mobjNode.Attributes)
        End Get
    End Property

    Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode Implements IXMLDOMNode.appendChild
        Return Wrap(mobjNode.AppendChild(mobjOwnNode(newChild)))
    End Function

    ' Inserts before refChild, or appends when refChild is Nothing.
    Public Function insertBefore(ByVal newChild As IXMLDOMNode, ByVal refChild As Object) As IXMLDOMNode Implements IXMLDOMNode.insertBefore
        Dim objRef As XmlNode = Nothing
        If refChild IsNot Nothing Then objRef = DirectCast(refChild, XMLDOMNode).mobjNode
        Return Wrap(mobjNode.InsertBefore(mobjOwnNode(newChild), objRef))
    End Function

    Public Function removeChild(ByVal childNode As IXMLDOMNode) As IXMLDOMNode Implements IXMLDOMNode.removeChild
        mobjNode.RemoveChild(DirectCast(childNode, XMLDOMNode).mobjNode)
        Return childNode
    End Function
End Class

Friend Class XMLDOMAttribute
    Inherits XMLDOMNode
    Implements IXMLDOMAttribute

    Friend Sub New(ByVal vobjNode As XmlNode)
        MyBase.New(vobjNode)
    End Sub
End Class

Friend Class XMLDOMNamedNodeMap
    Implements IXMLDOMNamedNodeMap

    Private ReadOnly mobjMap As XmlAttributeCollection

    Friend Sub New(ByVal vobjMap As XmlAttributeCollection)
        mobjMap = vobjMap
    End Sub

    ' Nothing when there is no attribute at that index.
    Public Function item(ByVal index As Integer) As IXMLDOMNode Implements IXMLDOMNamedNodeMap.item
        If index < 0 Or index >= mobjMap.Count Then Return Nothing
        Return XMLDOMNode.Wrap(mobjMap(index))
    End Function
End Class

' The result of selectNodes, taken when the query runs.
Friend Class XMLDOMNodeList
    Implements IXMLDOMNodeList

    Private ReadOnly mcolNodes As New List(Of XmlNode)

    Friend Sub New(ByVal vobjList As XmlNodeList)
        For Each objNode As XmlNode In vobjList
            mcolNodes.Add(objNode)
        Next
    End Sub

    ' Nothing past the end of the list.
    Public Function item(ByVal index As Integer) As IXMLDOMNode Implements IXMLDOMNodeList.item
        If index < 0 Or index >= mcolNodes.Count Then Return Nothing
        Return XMLDOMNode.Wrap(mcolNodes(index))
    End Function

    Public ReadOnly Property length() As Integer Implements IXMLDOMNodeList.length
        Get
            Return mcolNodes.Count
        End Get
    End Property

    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        For Each objNode As XmlNode In mcolNodes
            Yield XMLDOMNode.Wrap(objNode)
        Next
    End Function
End Class

' The DOM document of MSXML 4.0; load is synchronous (async is not offered).
Public Class DOMDocument40
    Inherits XMLDOMNode

    Private ReadOnly mobjDoc As XmlDocument
    Private mbValidateOnParse As Boolean = True

    Public Sub New()
        MyBase.New(New XmlDocument())
        mobjDoc = DirectCast(mobjNode, XmlDocument)
    End Sub

    ' A path with backslashes or a URL; the platform's separator is put in for a path.
    Friend Shared Function mstrNativePath(ByVal vstrPath As String) As String
        If vstrPath.Contains("://") Then Return vstrPath
        Return vstrPath.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ' Loads the file; False (and an empty document) when it is missing or not well-formed.
    Public Function load(ByVal xmlSource As Object) As Boolean
        Try
            mobjDoc.Load(mstrNativePath(CStr(xmlSource)))
            Return True
        Catch
            mobjDoc.RemoveAll()
            Return False
        End Try
    End Function

    Public Sub save(ByVal destination As Object)
        mobjDoc.Save(mstrNativePath(CStr(destination)))
    End Sub

    ' Nothing when no node matches.
    Public Function selectSingleNode(ByVal queryString As String) As IXMLDOMNode
        Return Wrap(mobjDoc.SelectSingleNode(queryString))
    End Function

    Public Function selectNodes(ByVal queryString As String) As IXMLDOMNodeList
        Return New XMLDOMNodeList(mobjDoc.SelectNodes(queryString))
    End Function

    Public ReadOnly Property xml() As String
        Get
            Return mobjDoc.OuterXml
        End Get
    End Property

    Public Property validateOnParse() As Boolean
        Get
            Return mbValidateOnParse
        End Get
        Set(ByVal Value As Boolean)
            mbValidateOnParse = Value
        End Set
    End Property

    ' The stylesheet document compiled as XSLT 1.0; its base URI (the file it was loaded from)
    ' resolves xsl:include, xsl:import and document().
    Private Shared Function mobjStylesheet(ByVal vobjStylesheet As IXMLDOMNode) As XslCompiledTransform
        Dim objXslt As New XslCompiledTransform()
        objXslt.Load(DirectCast(vobjStylesheet, XMLDOMNode).mobjNode, New XsltSettings(True, False), New XmlUrlResolver())
        Return objXslt
    End Function

    ' The text that the stylesheet makes of this document.
    Public Function transformNode(ByVal stylesheet As IXMLDOMNode) As String
        Using objOut As New StringWriter()
            mobjStylesheet(stylesheet).Transform(mobjDoc, Nothing, objOut)
            Return objOut.ToString()
        End Using
    End Function

    ' Puts the result tree of the stylesheet into outputObject, a DOMDocument40.
    Public Sub transformNodeToObject(ByVal stylesheet As IXMLDOMNode, ByVal outputObject As Object)
        Dim objOutDoc As XmlDocument = DirectCast(outputObject, DOMDocument40).mobjDoc
        Dim objXslt As XslCompiledTransform = mobjStylesheet(stylesheet)
        objOutDoc.RemoveAll()
        Using objWriter As XmlWriter = objOutDoc.CreateNavigator().AppendChild()
            objXslt.Transform(mobjDoc, Nothing, objWriter)
        End Using
    End Sub
End Class

' The creatable class of the type library, as the interop assembly names it.
Public Class DOMDocument40Class
    Inherits DOMDocument40
End Class
