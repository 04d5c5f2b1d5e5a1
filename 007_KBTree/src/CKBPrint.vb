' Prints knowledge-base content chosen in a tree view by preparing files and then starting
' SurfPrint.exe from the client Bin folder with command-line switches. callPrintPage handles one
' node. callPrintSection collects a node and all its descendants into a KBPrint.kbp list file; in
' book mode it first reads the product's KB_TOC.xml and the book XML, then prints a generated
' cover page and contents page. Before each launch, PrepareForPrint converts an XML file, or the
' XML entries of the list file, to HTML under KB_Favorites\ConvertedXML. The methods share state
' through private fields: mvarsType picks the switches in callPrint, mvarsSingleFile and mstrFile
' hold the paths to print, and the product, book name and date read for the cover are reused in
' the book's header lines.
Option Strict Off
Option Explicit On

Imports Honeywell.International

Public Class CKBPrint
	
	''' <summary>
	''' Selects the branch in callPrint; set by the public entry points and by CreatePrintPages just
	''' before each print.
	''' </summary>
	Private mvarsType As String
	''' <summary>
	''' Argument string built by callPrint for the current launch.
	''' </summary>
	Private mstrFileToPrint As String
	''' <summary>
	''' Path of the single page, cover page or contents page to print; left empty when the page
	''' builder could not create its file.
	''' </summary>
	Private mvarsSingleFile As String
	Private mstrFavLocation As String
    ''' <summary>
    ''' Shared between CreateHTMFileForTOC, which opens it, and CreateTableOfContents, which appends
    ''' headings before CreatePrintPages closes it.
    ''' </summary>
    Private mobjTextStream As Scripting.TextStream
	''' <summary>
	''' Path of the KBPrint.kbp list file written by modCreateKBPrintSectionFile and printed by the
	''' Section and Book cases.
	''' </summary>
	Private mstrFile As String
	''' <summary>
	''' Product, book name and book date are filled by CreatePrintPages and read by the cover page
	''' and the Book print arguments.
	''' </summary>
	Private mstrBookName As String
	Private mstrProduct As String
	Private mstrBookDate As String

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Exposes the value callPrint switches on; callPrint acts only on "Single File", "Section",
    ''' "CoverPage" and "Book".
    ''' </summary>
    Public Property sType() As String
        Get
            On Error GoTo sTypeErr:
            sType = mvarsType
            On Error GoTo 0
            Exit Property
sTypeErr:
            Err.Raise(Err.Number, "CKBPrint - Get sType ", Err.Description)
        End Get
        Set(ByVal Value As String)
            On Error GoTo sTypeErr:
            mvarsType = Value
            On Error GoTo 0
            Exit Property
sTypeErr:
            Err.Raise(Err.Number, "CKBPrint - Set sType ", Err.Description)
        End Set
    End Property
	
    Private Sub callPrint()
        On Error GoTo callPrintErr:
        Dim strDateLine, strBookTitle, strPrintPgm As String
		
        ' Process.Start does not wait for the program to exit, so the cover, contents and book
        ' jobs of one book print are all started in turn.
        strPrintPgm = gstrKBClient & "Bin\SurfPrint.exe"

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' Any value other than the four cases below starts nothing.
		Select Case mvarsType
			
			Case "Single File"
				
				' PrepareForPrint takes the field by reference and replaces an .xml path with its
				' converted .html path, so the quoting below uses the converted file.
				PrepareForPrint(mvarsSingleFile)
                mstrFileToPrint = Chr(34) & mvarsSingleFile & Chr(34)
                System.Diagnostics.Process.Start(strPrintPgm, mstrFileToPrint & " /S")
				
			Case "Section"
				
				PrepareForPrint(mstrFile)
				' Here the quotes wrap the /F switch together with the list file path as one
				' argument.
				mstrFileToPrint = Chr(34) & "/F " & mstrFile & Chr(34)
                System.Diagnostics.Process.Start(strPrintPgm, mstrFileToPrint)
				
			Case "CoverPage"
				
				' The cover and contents pages are HTML written by this class, so no conversion is
				' done; the contents page is also printed through this case.
				mstrFileToPrint = Chr(34) & " /1  /2  /3  /4 " & mvarsSingleFile & Chr(34)
                System.Diagnostics.Process.Start(strPrintPgm, mstrFileToPrint)
				
			Case "Book"
				
                PrepareForPrint(mstrFile)

                ' Product and book name go after /2, the book date and the print date and time
                ' after /3, the page counter text after /4 and the list file after /F. If no cover
                ' was built, these fields hold whatever values they had before.
                strBookTitle = Chr(34) & mstrProduct & " " & mstrBookName & Chr(34)
                strDateLine = Chr(34) & mstrBookDate & _
                 "             Printed from Knowledge Builder - " & Today & "," & TimeOfDay & Chr(34)

                mstrFileToPrint = "/1 /2" & strBookTitle & " /3" & strDateLine & " " & _
                    "/4" & Chr(34) & "@Page of @PageTot" & Chr(34) & " /F" & Chr(34) & _
                    mstrFile & Chr(34)

                System.Diagnostics.Process.Start(strPrintPgm, mstrFileToPrint)
						
		End Select

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub
callPrintErr:
        Err.Raise(Err.Number, "CKBPrint - callPrint ", Err.Description)
    End Sub
	
    Public Sub callPrintPage(ByRef nodNode As System.Windows.Forms.TreeNode)
        On Error GoTo callPrintPageErr
        Dim strFileToBePrinted, strBookmark As String

        ' Set before callPrint so it takes the single-file branch.
        mvarsType = "Single File"

        strFileToBePrinted = funGetFileLink(nodNode.Tag)
        ' InStr returns a position, so the Or is nonzero when any of the extensions appears
        ' anywhere in the lowercased link; ".htm" also matches ".html".
        If InStr(LCase(strFileToBePrinted), ".htm") Or InStr(LCase(strFileToBePrinted), ".html") Or InStr(LCase(strFileToBePrinted), ".xml") Then
            strBookmark = funReturnBookmark(strFileToBePrinted)
            ' Whatever suffix funReturnBookmark returns is cut off the end, leaving a path
            ' relative to the server Docs folder.
            strFileToBePrinted = Left(strFileToBePrinted, Len(strFileToBePrinted) - Len(strBookmark))

            mvarsSingleFile = gstrKBServer & "Docs\" & strFileToBePrinted
            callPrint()
        ElseIf InStr(LCase(strFileToBePrinted), ".doc") Then
            ' A .doc link only shows resource message 7042; links of any other type are ignored
            ' without a message.
            MsgBox(objResource.getString("str" & (7042).ToString))
        End If

        Exit Sub
callPrintPageErr:
        Err.Raise(Err.Number, "CKBPrint - callPrintPage ", Err.Description)
    End Sub

    Public Sub callPrintSection(ByRef nodNode As System.Windows.Forms.TreeNode, Optional ByRef vbBook As Boolean = False)
        On Error GoTo callPrintSectionErr:
        ' Each link is also its own key, so a path can appear only once, and the order of adding
        ' is the print order.
        Dim colLink As New Microsoft.VisualBasic.Collection
        Dim intPrintCoverLoc, intTitleLoc, intBookLoc As Short
        Dim strTitle, strBook, strFileName, strLink, strBookmark As String
		
		'Add the node itself to the collection of links
        strFileName = funGetFileLink(nodNode.Tag)
        ' The node's own link goes first; a link that is empty after trimming is not added.
        If InStr(LCase(strFileName), ".htm") Or InStr(LCase(strFileName), ".html") Or InStr(LCase(strFileName), ".xml") Then
            strBookmark = funReturnBookmark(strFileName)
            strFileName = Left(strFileName, Len(strFileName) - Len(strBookmark))

            If Len(strFileName) > 0 Then
                strLink = gstrKBServer & "Docs\" & strFileName
                colLink.Add(strLink, strLink)
            End If
        ElseIf InStr(LCase(strFileName), ".doc") Then
            MsgBox(objResource.getString("str" & (7042).ToString))
        End If

		' Build collection of document links
		NodesToPrint(nodNode, colLink)
        'If there are no links in the collection, cancel the print
		If colLink.Count = 0 Then
            ' Reached when neither the node nor any descendant has an htm, html or xml link.
            MsgBox(objResource.getString("str" & gMSG_ONLY_HTM_XML_NO), vbOKOnly + vbInformation, "Knowledge Builder")
			Exit Sub
		End If
		'Get the values in the <KB></KB> for cover page
		If vbBook Then
            ' The tag is parsed by markers: for "x<KB>Prod@kb@ACR<-KB->", <KB> is at 2 and @kb@ at
            ' 10, so the book is Mid(tag, 6, 4) = "Prod" and the title is Mid(tag, 14, 3) = "ACR".
            strTitle = nodNode.Tag
            intPrintCoverLoc = InStr(1, strTitle, "<KB>")
            intTitleLoc = InStr(1, strTitle, "@kb@")
            intBookLoc = InStr(1, strTitle, "<-KB->")
            
            ' Without both markers no cover or contents page is made, but the section is still
            ' printed with the Book switches.
            If Not intPrintCoverLoc = 0 And Not intTitleLoc = 0 Then
                'Get bookname from tag
                strBook = Mid(strTitle, intPrintCoverLoc + Len("<KB>"), intTitleLoc - (intPrintCoverLoc + Len("<KB>")))

                'Get section name from tag
                If intBookLoc Then
                    strTitle = Mid(strTitle, intTitleLoc + Len("@kb@"), intBookLoc - (intTitleLoc + Len("@kb@")))
                Else
                    ' With no end marker the title runs to the end of the tag, hence the length of
                    ' Len minus the start position plus one.
                    strTitle = Mid(strTitle, intTitleLoc + Len("@kb@"), Len(strTitle) - (intTitleLoc + Len("@kb@")) + 1)
                End If

                'If these values has been provided, create cover, out of contents
                If strBook <> vbNullString And strTitle <> vbNullString Then
                    ' CreatePrintPages starts the cover and contents print jobs itself and fills
                    ' the fields that the Book case reads.
                    CreatePrintPages(strBook, strTitle)
                End If
            End If
			mvarsType = "Book"
		Else
			mvarsType = "Section"
		End If

		' Must run before callPrint: it sets mstrFile, which PrepareForPrint rewrites and the
		' printer program receives.
		modCreateKBPrintSectionFile(colLink)
        callPrint()

        Exit Sub
callPrintSectionErr:
        Err.Raise(Err.Number, "CKBPrint - callPrintSection ", Err.Description)
    End Sub
	
    ''' <summary>
    ''' Finds the book by acronym in the product's KB_TOC.xml, reads its name and build date, and
    ''' writes and prints a cover page and then a contents page built from the book's H1 headings.
    ''' </summary>
    Private Sub CreatePrintPages(ByVal vstrProductName As String, ByVal vstrBookAcro As String)

        Try
            Dim objTasks As New KB_GeneralTasks.CTasks

            Dim XMLNode As System.Xml.XmlNode
            Dim listXMLNodes As System.Xml.XmlNodeList
            Dim xmlDom As New System.Xml.XmlDocument
            Dim objChildNode As System.Xml.XmlNode

            Dim objContRepositories As New KB_Utilities.CKBContentRepositories
            Dim strLocation, strDateProcess, strBookFile As String

            strLocation = Nothing : strBookFile = Nothing

            strLocation = objContRepositories.GetKBLocationPath(vstrProductName)
            strLocation = objTasks.AppendBackSlash(strLocation)

            ' Outside that product only the text up to and including the first space is kept, e.g.
            ' "Plant Docs" gives "Plant " (InStr is 6); a name with no space gives an empty
            ' string, since Mid gets a length of 0.
            If InStr(vstrProductName, "Knowledge Builder Tools") = 0 Then
                mstrProduct = Mid(vstrProductName, 1, InStr(vstrProductName, " "))
            Else
                mstrProduct = vstrProductName
            End If

            ' Evaluated as (strLocation = vbNullString) = False, so the TOC is read only when a
            ' location was returned.
            If strLocation = vbNullString = False Then

                xmlDom = New System.Xml.XmlDocument
                strLocation = strLocation & "KB_TOC.xml"
                ' Any load or query failure is swallowed here, leaving the book file, name or date
                ' unset. The acronym is placed inside single quotes in the XPath, so an acronym
                ' containing an apostrophe makes the query fail in the same way.
                Try
                    'Read the TOC
                    xmlDom.Load(strLocation)

                    'Read file attribute from TOC 
                    XMLNode = xmlDom.SelectSingleNode("KB_Master/KB_Books/Book[Book_Acro='" & vstrBookAcro & "']")
                    If XMLNode Is Nothing = False Then
                        objChildNode = XMLNode.SelectSingleNode("Book_File")
                        If objChildNode Is Nothing = False Then
                            strBookFile = objChildNode.InnerText
                        End If
                        ' Without a Book_Folder the file name is dropped, so the book XML is not
                        ' read and no contents page is made.
                        objChildNode = XMLNode.SelectSingleNode("Book_Folder")
                        If objChildNode Is Nothing = False Then
                            strBookFile = objChildNode.InnerText & "\" & strBookFile
                        Else
                            strBookFile = Nothing
                        End If
                        objChildNode = XMLNode.SelectSingleNode("Book_Name")
                        If objChildNode Is Nothing = False Then
                            mstrBookName = objChildNode.InnerText
                        End If
                    End If

                    'Read Build Date from TOC
                    objChildNode = xmlDom.SelectSingleNode("KB_Master/KB/KB_Date_Process")
                    If objChildNode Is Nothing = False Then
                        strDateProcess = objChildNode.InnerText
                    End If
                Catch ex As Exception
                End Try
            End If

            'Open the converted XMl file and read Book Build Date
            'If the book has no build date, date of last TOC process will be used
            If strBookFile = vbNullString = False Then
                ' The book path is relative to the product's folder under the server Docs folder.
                ' When this block is skipped, mstrBookDate keeps its earlier value.
                xmlDom = New System.Xml.XmlDocument
                strBookFile = gstrKBServer & "Docs\" & vstrProductName & "\" & strBookFile
                Try
                    xmlDom.Load(strBookFile)
                    objChildNode = xmlDom.SelectSingleNode("Book_Master/Book/Book_BuildDate")
                    If objChildNode Is Nothing = False Then
                        mstrBookDate = objChildNode.InnerText
                    Else
                        mstrBookDate = strDateProcess
                    End If

                    'Get all Heading 1 nodes. Will be used later to creat table of contents
                    listXMLNodes = xmlDom.SelectNodes("Book_Master/Book_Headings/Heading[@level='H1']")
                Catch ex As Exception
                    ' On a load failure listXMLNodes stays Nothing, so no contents page is made.
                    mstrBookDate = strDateProcess
                End Try
            End If

            'Create Cover Page
            mvarsType = "CoverPage"
            ' The type is set first because callPrint reads it, and it stays "CoverPage" for the
            ' contents page as well, so both pages get the same switches.
            CreateHTMCoverPage()
            ' An empty path means no file was made, for example when the KB_Favorites folder does
            ' not exist.
            If mvarsSingleFile = vbNullString = False Then
                callPrint()
            End If

            'Create TOC file
            If listXMLNodes Is Nothing = False Then
                ' SelectNodes gives an empty list rather than Nothing when no H1 headings match,
                ' so this runs whenever the book XML loaded; the page may then hold only the
                ' Contents title.
                CreateHTMFileForTOC()
                If mvarsSingleFile = vbNullString = False Then
                    ' CreateHTMFileForTOC leaves the stream open for the headings; it must be
                    ' closed and the file finished before printing, and closed on an error too.
                    Try
                        ' Top-level headings start at level 1, which is written as h2.
                        CreateTableOfContents(listXMLNodes, 1)
                        mobjTextStream.WriteLine("</Body></HTML>")
                    Finally
                        mobjTextStream.Close()
                    End Try
                    callPrint()
                End If
            End If
        Catch ex As Exception
            ' Errors raised by the helpers, including callPrint, are raised again here under this
            ' method's name.
            Err.Raise(Err.Number, "CKBPrint - CreatePrintPages ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one heading line per node and recurses into its child Heading nodes, so the nesting
    ''' of the XML becomes the indent and heading size. Level 1 gives h2 with no indent, level 3
    ''' gives h4 with 15 non-breaking spaces, and level 5 or deeper gives h5 with 25 or more spaces
    ''' in normal weight.
    ''' </summary>
    Private Sub CreateTableOfContents(ByVal objNodeList As System.Xml.XmlNodeList, ByVal intLevel As Short)
        On Error GoTo CreateTableOfContentsErr
		
        Dim i As Short
        Dim xmlNodes As System.Xml.XmlNodeList
        Dim XMLNode, XMLChildNode As System.Xml.XmlNode
		Dim strEndHeadingTag, strStartHeadingTag, strSpace As String
		
        ' Indent is five non-breaking spaces per level, starting from level 2.
        If intLevel > 1 Then
            For i = 1 To intLevel * 5
                strSpace = strSpace & "&nbsp;"
            Next i
        End If
		' h5 is the smallest heading used, so every level past 4 shares it.
		If intLevel <= 4 Then
			strStartHeadingTag = "<h" & CStr(intLevel + 1) & ">"
			strEndHeadingTag = "</h" & CStr(intLevel + 1) & ">"
		Else
			strStartHeadingTag = "<h5" & ">"
			strEndHeadingTag = "</h5>"
		End If
		
        For Each XMLNode In objNodeList
            ' A heading with no HName child leaves XMLChildNode as Nothing, and reading InnerText
            ' then raises, which the handler raises again.
            XMLChildNode = XMLNode.SelectSingleNode("HName")
            If intLevel > 3 Then
                mobjTextStream.WriteLine(strStartHeadingTag & "<span style='font-weight:normal'>" & strSpace & XMLChildNode.InnerText & "</span>" & strEndHeadingTag & vbNewLine)
            Else
                mobjTextStream.WriteLine(strStartHeadingTag & strSpace & XMLChildNode.InnerText & strEndHeadingTag & vbNewLine)
            End If
            ' Only direct Heading children are selected here; deeper ones are reached by the
            ' recursion.
            xmlNodes = XMLNode.SelectNodes("Heading")
            If xmlNodes Is Nothing = False Then
                CreateTableOfContents(xmlNodes, intLevel + 1)
            End If
        Next XMLNode
        Exit Sub
CreateTableOfContentsErr:
        Err.Raise(Err.Number, "CKBPrint - CreateTableOfContents ", Err.Description)
    End Sub

    ''' <summary>
    ''' Creates KBPrint_TOC.htm in KB_Favorites and writes the page head and the Contents title,
    ''' leaving mobjTextStream open for the caller to append the headings and close it.
    ''' </summary>
    Private Sub CreateHTMFileForTOC()
        On Error GoTo CreateHompageErr
		
		Dim strHTMencoding As String
		
		Dim objTasks As New KB_GeneralTasks.CTasks
        Dim objSystemInfo As New KB_Utilities.CSystemInfo
        Dim objFSO As New Scripting.FileSystemObject

        ' Cleared first so that a missing folder or a failure leaves it empty, which the caller
        ' tests before printing.
        mvarsSingleFile = vbNullString
		If Not objSystemInfo Is Nothing Then
			
			mstrFavLocation = objTasks.AppendBackSlash(objSystemInfo.MyDocsLocation) & "KB_Favorites"
			mstrFavLocation = objTasks.AppendBackSlash(mstrFavLocation)
			
			
			If objFSO.FolderExists(mstrFavLocation) Then

                ' The True argument overwrites the file left by an earlier print.
                mobjTextStream = objFSO.CreateTextFile(mstrFavLocation & "KBPrint_TOC.htm", True)
				
				If Not mobjTextStream Is Nothing Then
					
					mvarsSingleFile = mstrFavLocation & "KBPrint_TOC.htm"
					
					strHTMencoding = strHTMencoding & "<HTML>" & vbCr
					strHTMencoding = strHTMencoding & "<Head><Style>" & vbNewLine
					strHTMencoding = strHTMencoding & "h1{font-size:16.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
					strHTMencoding = strHTMencoding & "h2{font-size:14.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
					strHTMencoding = strHTMencoding & "h3{font-size:12.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
					strHTMencoding = strHTMencoding & "h4{font-size:10.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
					strHTMencoding = strHTMencoding & "h5{font-size:10.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
					strHTMencoding = strHTMencoding & "</style></Head><Body>" & vbNewLine
					strHTMencoding = strHTMencoding & "<BR><BR><h1 align=Center>" & "Contents" & "</h1>"
                    mobjTextStream.Write(strHTMencoding)
				End If
			End If
		End If
		
		Exit Sub
		
CreateHompageErr: 
        mvarsSingleFile = vbNullString
        Err.Raise(Err.Number, "CKBPrint - CreateHTMFileForTOC ", Err.Description)

    End Sub

    ''' <summary>
    ''' Writes KBPrint_Cover.htm in KB_Favorites with the product, book name, published date and the
    ''' current date and time, and closes it; mvarsSingleFile points at it only when the file was
    ''' created.
    ''' </summary>
    Private Sub CreateHTMCoverPage()
        On Error GoTo CreateHTMCoverPageErr

        Dim objTasks As New KB_GeneralTasks.CTasks
        Dim objSystemInfo As New KB_Utilities.CSystemInfo
        Dim objFSO As New Scripting.FileSystemObject

        Dim strHTMencoding As String

        ' Cleared first so that a missing KB_Favorites folder leaves no file to print.
        mvarsSingleFile = vbNullString
        If Not objSystemInfo Is Nothing Then

            mstrFavLocation = objTasks.AppendBackSlash(objSystemInfo.MyDocsLocation) & "KB_Favorites"
            mstrFavLocation = objTasks.AppendBackSlash(mstrFavLocation)
            If objFSO.FolderExists(mstrFavLocation) Then

                mobjTextStream = objFSO.CreateTextFile(mstrFavLocation & "KBPrint_Cover.htm", True)

                If Not mobjTextStream Is Nothing Then

                    mvarsSingleFile = mstrFavLocation & "KBPrint_Cover.htm"

                    strHTMencoding = strHTMencoding & "<HTML>" & vbCr
                    strHTMencoding = strHTMencoding & "<Head><Style>" & vbNewLine
                    strHTMencoding = strHTMencoding & "h1{font-size:24.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
                    strHTMencoding = strHTMencoding & "h2{font-size:20.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
                    strHTMencoding = strHTMencoding & "h3{font-size:10.0pt;font-family:Arial;Font -Style: Bold}" & vbNewLine
                    strHTMencoding = strHTMencoding & "</style></Head><Body><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR><BR>" & vbNewLine
                    strHTMencoding = strHTMencoding & "<h2 Align=Right>" & mstrProduct & "</h2>" & vbNewLine
                    strHTMencoding = strHTMencoding & "<h1 Align=Right>" & mstrBookName & "</h1>" & vbNewLine
                    strHTMencoding = strHTMencoding & "<h3 Align=Right><span style='font-weight:normal'> Published:" & mstrBookDate & "</span></h3>" & vbNewLine
                    strHTMencoding = strHTMencoding & "<h3 Align=Right>Printed from Knowledge Builder - " & Today & "," & TimeOfDay & "</h3>" & vbNewLine
                    strHTMencoding = strHTMencoding & "</Body></HTML>"
                    mobjTextStream.Write(strHTMencoding)
                    mobjTextStream.Close()
                End If
            End If
        End If

        Exit Sub

CreateHTMCoverPageErr:
        mvarsSingleFile = vbNullString
        Err.Raise(Err.Number, "CKBPrint - CreateHTMCoverPage ", Err.Description)

    End Sub
	
    ''' <summary>
    ''' Walks every descendant of the node, depth first and before its siblings, and appends each
    ''' htm, html or xml link as a full server Docs path. The node itself is not visited here.
    ''' </summary>
    Private Sub NodesToPrint(ByVal nodNode As System.Windows.Forms.TreeNode, ByRef ColPrint As Microsoft.VisualBasic.Collection)
        On Error GoTo NodesToPrintErr1
		
        Dim strLink, strMoniker, strBookmark As String
        Dim nodFirstlvl As System.Windows.Forms.TreeNode
		
		nodFirstlvl = nodNode.FirstNode
		Do While Not nodFirstlvl Is Nothing
            strLink = funGetFileLink(nodFirstlvl.Tag)
            If InStr(LCase(strLink), ".htm") Or InStr(LCase(strLink), ".html") Or InStr(LCase(strLink), ".xml") Then
                strBookmark = funReturnBookmark(strLink)
                strLink = Left(strLink, Len(strLink) - Len(strBookmark))
            End If
            If Len(strLink) > 0 And (InStr(LCase(strLink), ".htm") Or InStr(LCase(strLink), ".html") Or InStr(LCase(strLink), ".xml")) Then
                ' Add raises on a duplicate key; this handler resumes past it, so a repeated link
                ' is dropped and keeps its first position.
                On Error GoTo NodesToPrintErr2
                strMoniker = gstrKBServer & "Docs\" & strLink
                ColPrint.Add(strMoniker, strMoniker)
            End If
			' Switched back so that any other error in the walk is raised again.
			On Error GoTo NodesToPrintErr1
            If Not nodFirstlvl.FirstNode Is Nothing Then
                NodesToPrint(nodFirstlvl, ColPrint)
            End If
			
			' NextNode moves to the next sibling, ending the loop after the last child.
			nodFirstlvl = nodFirstlvl.NextNode
        Loop
        Exit Sub
NodesToPrintErr2:
        Resume Next
NodesToPrintErr1:
        nodFirstlvl = Nothing
        Err.Raise(Err.Number, "CKBPrint - NodesToPrint", Err.Description)
    End Sub

    ''' <summary>
    ''' Writes the links, one per line in collection order, to KBPrint.kbp in KB_Favorites and
    ''' stores that path in mstrFile.
    ''' </summary>
    Private Function modCreateKBPrintSectionFile(ByRef colLink As Microsoft.VisualBasic.Collection)
        On Error GoTo ASErr:
        Dim i As Short
        Dim objWriter As System.IO.StreamWriter
        Dim objSystemInfo As New KB_Utilities.CSystemInfo

        If Not objSystemInfo Is Nothing Then
            mstrFile = objSystemInfo.MyDocsLocation & "\KB_Favorites\KBPrint.kbp"
        End If

        ' Deleted first so the new list fully replaces the old one.
        If System.IO.File.Exists(mstrFile) Then
            System.IO.File.Delete(mstrFile)
        End If

        objWriter = New System.IO.StreamWriter(mstrFile)

        ' Collection items are numbered from 1.
        For i = 1 To colLink.Count
            objWriter.WriteLine(colLink.Item(i))
        Next i

        objWriter.Close()
        Exit Function
ASErr:
        Err.Raise(Err.Number, "CKBPrint - modCreateKBPrintSectionFile ", Err.Description)
    End Function
	
	''' <summary>
	''' Converts XML input to HTML in KB_Favorites\ConvertedXML before printing. For a .kbp list
	''' each XML line is converted and the list is rewritten with the HTML paths; for a single XML
	''' file the by-reference argument is replaced with the HTML path; any other file is left as it
	''' is.
	''' </summary>
	Private Sub PrepareForPrint(ByRef strFileToPrint As String)
        Dim objUT As New KB_Utilities.CSystemInfo
        Dim objFileSys As Scripting.FileSystemObject
        Dim strExt As String
        Dim strFile As String
        Dim strHTMLFolder As String
        Dim objTasks As KB_GeneralTasks.CTasks

        Try
            objFileSys = New Scripting.FileSystemObject
            Dim objTextStream As Scripting.TextStream
            Dim strTmpText As String
            Dim strHTMLFileName As String
            Dim strHTMLFullFile As String

            ' The extension is the text after the last dot, e.g. "KBPrint.kbp" gives "kbp"; with
            ' no dot InStrRev is 0 and the whole string is returned.
            strExt = LCase(Right(strFileToPrint, Len(strFileToPrint) - InStrRev(strFileToPrint, ".")))

            strHTMLFolder = objUT.MyDocsLocation & "\KB_Favorites\ConvertedXML\"

            'If the folder for converted files does not exist, create it
            If objFileSys.FolderExists(strHTMLFolder) = False Then
                objFileSys.CreateFolder(strHTMLFolder)
            End If

            objTasks = New KB_GeneralTasks.CTasks

            If LCase(strExt) = "kbp" Then
                objTextStream = objFileSys.OpenTextFile(strFileToPrint, Scripting.IOMode.ForReading)
				
                Do While objTextStream.AtEndOfStream = False
                    strFile = objTextStream.ReadLine

                    If LCase(Right(strFile, Len(strFile) - InStrRev(strFile, "."))) = "xml" Then
                        ' The name keeps everything up to and including the last dot and appends
                        ' "html", so "a.xml" becomes "a.html".
                        strHTMLFileName = Left(objFileSys.GetFileName(strFile), InStrRev(objFileSys.GetFileName(strFile), ".")) & "html"
                        strHTMLFullFile = strHTMLFolder & strHTMLFileName

                        objTasks.XMLToHTML(strFile, strHTMLFullFile)
                    Else
                        strHTMLFullFile = strFile
                    End If

                    ' Collected with CRLF line ends so the rewritten list keeps one path per line
                    ' in the same order.
                    strTmpText = strTmpText & strHTMLFullFile & vbCrLf
                Loop
                objTextStream.Close()

                ' Reopened for writing, which replaces the old contents with the converted list.
                objTextStream = objFileSys.OpenTextFile(strFileToPrint, Scripting.IOMode.ForWriting, True)
                objTextStream.Write(strTmpText)
                objTextStream.Close()
            ElseIf (LCase(strExt) = LCase(".xml")) Or (LCase(strExt) = LCase("xml")) Then
                strHTMLFileName = Left(objFileSys.GetFileName(strFileToPrint), InStrRev(objFileSys.GetFileName(strFileToPrint), ".")) & "html"
                strHTMLFullFile = strHTMLFolder & strHTMLFileName

                objTasks.XMLToHTML(strFileToPrint, strHTMLFullFile)
                ' Updates the caller's variable, which callPrint then quotes and passes to the
                ' printer program.
                strFileToPrint = strHTMLFullFile

            End If
        Catch ex As Exception
            ' The error is shown to the user first and then raised again to the caller.
            MsgBox(ex.Message)
            Err.Raise(Err.Number, "CKBPrint - PrepareForPrint", ex.Message)
		End Try
	End Sub
	
    ''' <summary>
    ''' Returns True as soon as the installed-printer list has any entry; with zero printers the
    ''' loop body never runs, the result stays False and the message is shown.
    ''' </summary>
    Public Function IsDefaulPrinter() As Boolean

        Dim Print As System.Drawing.Printing.PrintDocument

        Dim I As Integer

        Try
            Print = New System.Drawing.Printing.PrintDocument
            '*****Get the default Printer
            Dim blnThisOne As Boolean

            blnThisOne = False
            IsDefaulPrinter = False

            For I = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                blnThisOne = True
                IsDefaulPrinter = True
                Exit For
            Next I

            If Not blnThisOne Then
                MsgBox(objResource.getString("str" & gERR_NO_DEFAULT_PRINTER), vbOKOnly + vbInformation, "Knowledge Builder")
            End If
        Catch ex As Exception
            Err.Raise(Err.Number, "KB_Tree - CKBPrint::IsDefaulPrinter", ex.Message)
		End Try
	End Function
End Class
