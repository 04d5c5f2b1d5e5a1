Option Explicit Off
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Interop.MSXML2


''' <summary>
''' SAX handler over the contents file: Heading sets level and type, HName gives the title and link
''' part, HFile gives the document, and one FT element is written per distinct file name.
''' </summary>
Class ContentBookImpl
    Implements IVBSAXContentHandler
    ' CONSTANTS
    Private Const HEADDING As String = "Heading"
    Private Const HNAME As String = "HName"
    Private Const HFILE As String = "HFile"
    Private strBookFile As String 'Book source (file:///)
    ''' <summary>
    ''' File names already written, so a document referenced by several headings yields one entry.
    ''' </summary>
    Private arrsFileNames() As String
    Private strText As String
    Private strDocGroup As String
    Private strTempFullname As String
    Private strType As String
    Private strMapAddr As String
    Private strFullLinkValue As String
    Private strLevel As String 'Section Level
    Private bstartParse As Boolean
    Private bStartPopulate As Boolean
    Private strHfile As String
    Private strFlink As String
    Private strFullName As String

    Private Sub mGenerateXMLTag(ByRef robjXMLContent As IVBSAXContentHandler, ByRef robjAtrs As SAXAttributes40, ByVal vstrTagName As String, ByVal vstrTagContent As String)
        'Purpose: Generate the Given XML Tag
        'Argument:  rbojXMLContent - Content handler Obj
        '           robjAtrs - Attributes to the given Tag
        '           vstrTagName - XML Tag Name
        '           vstrTagContent - Tag content


        On Error GoTo ErrHandler

        'Write the opening tag
        robjXMLContent.startElement("", "", vstrTagName, DirectCast(robjAtrs, IVBSAXAttributes))

        If vstrTagContent <> "" Then
            robjXMLContent.characters((vstrTagContent))
        End If
        'end content
        robjXMLContent.endElement("", "", vstrTagName)

        'Free SAXAttributes object
        robjAtrs.clear()
        Exit Sub

ErrHandler:
        MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mGenerateXMLTag", MsgBoxStyle.Critical)

    End Sub

    Private Sub endElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String) Implements IVBSAXContentHandler.endElement

        'Purpose: Write the file entry of the current heading

        ' VARIABLES
        Dim i As Short, j As Short, intLastSlot As Short, intLevel As Short
        Dim objAttributs As SAXAttributes40

        On Error Resume Next

        objAttributs = New SAXAttributes40
        ' check, whether startelement is HNAME
        If bstartParse Then

            bstartParse = False

            ' The visible heading text becomes the title; the link path may use the HName
            ' attribute instead.
            strFullName = strTempFullname

            If (strFlink <> "none") Then strTempFullname = strFlink

            ' Only the last character of the level is used, e.g. level "3" stores at slot 4. A
            ' non-numeric level leaves Err set and intLastSlot at 0, so no link path is rebuilt.
            intLevel = CShort(VB.Right(Trim(strLevel), 1))

            If Err.Number = 0 Then
                ' Resizing to the current depth drops deeper slots, so the array holds only the
                ' chain leading to this heading.
                ReDim Preserve gArrFullLink(intLevel + 1)
                gArrFullLink(intLevel + 1) = strTempFullname
                intLastSlot = intLevel + 1
            End If


            ' Slots 1 to intLastSlot are joined with "@kb@", skipping entries equal to gFPath except slot
            ' 1, e.g. "A","B","C" give "A@kb@B@kb@C".
            If intLastSlot > 1 Then
                strFullLinkValue = gArrFullLink(1)

                For j = 2 To intLastSlot
                    If gArrFullLink(j) <> gFPath Then strFullLinkValue = strFullLinkValue + "@kb@" + gArrFullLink(j)
                Next j
            End If

        End If

        ' check whether startelement is HFILE
        If bStartPopulate Then

            bStartPopulate = False

            ' A heading of type none has no document; it is recorded as "none" and no FT element
            ' is written.
            If UCase(strType) = "NONE" Then
                strText = "none"
                strType = ""
                strHfile = "none"
                strMapAddr = "none"
            End If

            For i = 0 To UBound(arrsFileNames)
                If arrsFileNames(i) = strText Then
                    'This file is already available in the array
                    Exit For
                End If
            Next
            Err.Clear()
            ' When the array is still unallocated, UBound raises; with Resume Next execution
            ' enters this block, and the set Err selects the first ReDim.
            If i > UBound(arrsFileNames) Then
                'Resize the array
                If Err.Number <> 0 Then
                    ReDim Preserve arrsFileNames(1)
                Else
                    ReDim Preserve arrsFileNames(UBound(arrsFileNames) + 1)
                End If

                arrsFileNames(i) = strText
                objAttributs.clear()

                If strText <> "none" Then
                    ' F is the document path under the book folder, T the heading title, L the
                    ' "@kb@" link path.
                    objAttributs.addAttribute("", "", "F", "", gstrBookFolder + "\" + strText)
                    objAttributs.addAttribute("", "", "T", "", Trim(strFullName))
                    objAttributs.addAttribute("", "", "L", "", Trim(strFullLinkValue))
                    mGenerateXMLTag(gobjContentHandler, objAttributs, "FT", Nothing)
                End If

            End If
            ' Cleared so the next HFile starts without the previous value.
            strHfile = ""

        End If


    End Sub

    Private Sub characters(ByRef text As String) Implements IVBSAXContentHandler.characters

        'Purpose: Retrieve the heading names from Content XML file
        'Arguments:  text - Description of parameter.

        '*** Handle Errors ***

        On Error Resume Next

        ' check whether startelement is HNAME
        If bstartParse Then
            ' Heading text may arrive in several calls, so it is appended; startElement resets it.
            strTempFullname += text
        End If

        ' check whether startelement is HFILE
        If bStartPopulate Then
            ' The file name may arrive in several calls as well.
            strText += text
        End If

    End Sub

    Private WriteOnly Property documentLocator() As IVBSAXLocator Implements IVBSAXContentHandler.documentLocator
        Set(ByVal Value As IVBSAXLocator)
            'Book source (file:///)
            strBookFile = Replace(Value.systemId, "%20", " ")
        End Set
    End Property


    Private Sub endDocument() Implements IVBSAXContentHandler.endDocument

        'PURPOSE: Notifies a parser that the parsing is completed for an XML
        'document.

        '*** Handle Errors ***
        On Error Resume Next

    End Sub

    Private Sub endPrefixMapping(ByRef strPrefix As String) Implements IVBSAXContentHandler.endPrefixMapping
    End Sub

    Private Sub ignorableWhitespace(ByRef strChars As String) Implements IVBSAXContentHandler.ignorableWhitespace
    End Sub

    Private Sub processingInstruction(ByRef target As String, ByRef data As String) Implements IVBSAXContentHandler.processingInstruction
    End Sub

    Private Sub skippedEntity(ByRef strName As String) Implements IVBSAXContentHandler.skippedEntity
    End Sub

    Private Sub startDocument() Implements IVBSAXContentHandler.startDocument
    End Sub

    Private Sub startPrefixMapping(ByRef strPrefix As String, ByRef strURI As String) Implements IVBSAXContentHandler.startPrefixMapping
    End Sub


    Public Sub startElement(ByRef strNamespaceURI As String, ByRef strLocalName As String, ByRef strQName As String, ByVal oAttributes As IVBSAXAttributes) Implements IVBSAXContentHandler.startElement

        'Purpose: Record the state of the current element
        'Argument:  strQName - Current element(Tag) name
        '           oAttributes - Current document's attributes

        '*** Handle Errors ***
        On Error Resume Next
        ' Reset on every start tag so each HName and HFile collects only its own text.
        strTempFullname = ""
        strText = ""
        'Depending upon the element type call the corresponding process
        Select Case strQName
            Case HEADDING
                'Process <Heading> tag and return
                strLevel = oAttributes.getValueFromQName("level")

                'Error No Level exixts
                If Err.Number <> 0 Then
                    ' Leaves strType at the previous heading's value.
                    MsgBox(LoadResString(103) & vbCr & strBookFile, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                strType = oAttributes.getValueFromQName("type")
                'Find the type of the book to start with 

            Case HNAME
                'Process <HName> tag and return
                bstartParse = True

                ' A heading of type none has no HFile, so HName also triggers the file step in
                ' endElement.
                If UCase(strType) = "NONE" Then
                    bStartPopulate = True
                End If
                If Not oAttributes.length < 1 Then
                    ' The first attribute is taken as the link part whatever its name; without
                    ' one, "none" keeps the heading text in the path.
                    strFlink = oAttributes.getValue(0)
                Else
                    strFlink = "none"
                End If
            Case HFILE
                bStartPopulate = True
                If strHfile = "Sect" Then
                    strHfile = strDocGroup & "_Sect"
                    strMapAddr = strDocGroup & "_Sect"

                Else
                    strMapAddr = "#TopOfPage"
                    ' The first attribute of HFile is taken whatever its name.
                    strHfile = oAttributes.getValue(0)

                End If
        End Select

    End Sub

End Class
