Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.io
Imports System.Xml
Imports VB = Microsoft.VisualBasic


''' <summary>
''' Builds one library's table of contents from KB_TOC.xml and, unless the library is a favourites
''' one, its category list from KB_BookCategories.xml. Books and categories are kept from index 1;
''' slot 0 is never a real entry.
''' </summary>
Public Class CKbuilder
	
	
    Private cstrName As String
    Private cstrLocation As String
    Private cstrPlatform As String
    Private cstrVariation As String
    Private cstrID As String
    Private cstrInstallDate As String
    Private cstrBuildDate As String
    ''' <summary>
    ''' TOC categories from index 1 up to cinttoctotcat, each held once. Example: book categories
    ''' "A", "B", "A" give (1)="A", (2)="B" and a count of 2.
    ''' </summary>
    Private cstrtoccat() As String

    Private cinttoctotcat As Integer

    Private caBookFiles() As CBook
    ''' <summary>
    ''' This is a Short, so more than 32,767 books overflows it.
    ''' </summary>
    Private cintBooks As Short
    ''' <summary>
    ''' Categories from index 1 up to cintTotalCat; consumers should read 1 to totalcategories.
    ''' </summary>
    Private castrCategories() As CCatinfo
    Private cintTotalCat As Short

    Private boolmercury As Boolean
    Private booltoccat As Boolean
    ''' <summary>
    ''' The CategoryName that subloadKBBookcat read last; the BookAcro entries after it belong to it.
    ''' </summary>
    Private cstrbookcat As String
	
	Public Property Name() As String
		Get
			
			On Error GoTo ErrHand
			
			Name = cstrName
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKSETNAME) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Name")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrName = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_BOOKSETNAME) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Name")
		End Set
	End Property
	
	Public Property Location() As String
		Get
			
			On Error GoTo ErrHand
			
			Location = cstrLocation
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBLOCATION) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Location")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrLocation = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBLOCATION) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Location")
		End Set
	End Property
	
	Public Property Platform() As String
		Get
			
			On Error GoTo ErrHand
			
			Platform = cstrPlatform
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBPLATFORM) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Platform")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrPlatform = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBPLATFORM) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Platform")
		End Set
	End Property
	
	Public Property Variation() As String
		Get
			
			On Error GoTo ErrHand
			
			Variation = cstrVariation
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBVARIATION) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Variation")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrVariation = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBVARIATION) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Variation")
		End Set
	End Property
	
	Public Property ID() As String
		Get
			
			On Error GoTo ErrHand
			
			ID = cstrID
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBID) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get ID")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrID = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBID) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set ID")
		End Set
	End Property
	
	Public Property InstallDate() As String
		Get
			
			On Error GoTo ErrHand
			
			InstallDate = cstrInstallDate
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBIS_DATE) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get InstallDate")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrInstallDate = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBIS_DATE) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set InstallDate")
		End Set
	End Property
	
	Public Property BuildDate() As String
		Get
			
			On Error GoTo ErrHand
			
			BuildDate = cstrBuildDate
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KBBUILD_DATE) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get BuildDate")
		End Get
		Set(ByVal Value As String)
			
			On Error GoTo ErrHand
			
			cstrBuildDate = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KBBUILD_DATE) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set BuildDate")
		End Set
	End Property
	
    Public Property Categories() As Object
        Get

            On Error GoTo ErrHand

            Categories = castrCategories

            Exit Property
ErrHand:
            gstrMsg = objResource.getString("str" & gERR_GETTING_KB_CATS) & " "
            gstrMsg = gstrMsg & ": " & Err.Description
            MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Categories")
        End Get
        Set(ByVal Value As Object)

            On Error GoTo ErrHand

            ' Each assignment appends a category rather than replacing the list.
            cintTotalCat = cintTotalCat + 1
            ReDim Preserve castrCategories(cintTotalCat)
            castrCategories(cintTotalCat) = New CCatinfo
            castrCategories(cintTotalCat).categoryname = CStr(Value)

            Exit Property
ErrHand:
            gstrMsg = objResource.getString("str" & gERR_SETTING_KB_CATS) & " "
            gstrMsg = gstrMsg & ": " & Err.Description
            MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Categories")
        End Set
    End Property
	
    Public Property Books() As Object
        Get

            On Error GoTo ErrHand

            Books = caBookFiles

            Exit Property
ErrHand:
            gstrMsg = objResource.getString("str" & gERR_GETTING_KB_BOOK_LIST) & " "
            gstrMsg = gstrMsg & ": " & Err.Description
            MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get Books")
        End Get
        Set(ByVal Value As Object)

            On Error GoTo ErrHand

            'UPGRADE_WARNING: Lower bound of collection caBookFiles has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-9CD9-4C8D-A7EB-6831A8963720"'
            cintBooks = cintBooks + 1
            ReDim Preserve caBookFiles(cintBooks)
            caBookFiles(cintBooks) = CType(Value, CBook)

            Exit Property
ErrHand:
            gstrMsg = objResource.getString("str" & gERR_SETTING_KB_BOOK_LIST) & " "
            gstrMsg = gstrMsg & ": " & Err.Description
            MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set Books")
            caBookFiles(cintBooks) = Nothing
        End Set
    End Property
	
	Public Property NumOfBooks() As Short
		Get
			
			On Error GoTo ErrHand
			
			NumOfBooks = cintBooks
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_GETTING_KB_BOOK_COUNT) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Get NumOfBooks")
		End Get
		Set(ByVal Value As Short)
			
			On Error GoTo ErrHand
			
			' This only changes the count; the array is not resized to match.
			cintBooks = Value
			
			Exit Property
ErrHand: 
			gstrMsg = objResource.getString("str" & gERR_SETTING_KB_BOOK_COUNT) & " "
			gstrMsg = gstrMsg & ": " & Err.Description
			MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::Set NumOfBooks")
		End Set
	End Property
	
	Public Property checkmercury() As Boolean
		Get
			
			On Error GoTo ErrHand
			
			checkmercury = boolmercury
			
			Exit Property
ErrHand: 
			MsgBox(Err.Description, MsgBoxStyle.Information, "CKbuilder:: Get Checkmercury")
		End Get
		Set(ByVal Value As Boolean)
			
			On Error GoTo ErrHand
			
			boolmercury = Value
			
			Exit Property
ErrHand: 
			MsgBox(Err.Description, MsgBoxStyle.Information, "CKbuilder::Set Checkmercury")
		End Set
	End Property
	
	Public ReadOnly Property totalcategories() As Integer
		Get
			
			
			totalcategories = cintTotalCat
		End Get
	End Property
	
	
	''' <summary>
	''' Loads the TOC and categories for gckbKBs(intcurrentkb). Only the books and the book and
	''' category counts are reset here. The TOC category list, booltoccat and checkmercury carry
	''' over between calls on the same instance.
	''' </summary>
	Public Sub subLoadKBTOC(ByVal intcurrentkb As Integer)
		
		On Error GoTo ErrHand
		
		Dim KB_TreeView As New KB_TreeView
		cintBooks = 0
		Erase caBookFiles
		cintTotalCat = 0
		
		Dim xmldoc As New System.Xml.XmlDocument
		Dim xmlkbtoc As New System.Xml.XmlDocument
		
		'UPGRADE_WARNING: Couldn't resolve default property of object xmlkbtoc.load. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		On Error GoTo ErrHand1
		' With no resolver, the document does not fetch external DTDs or entities that the file
		' refers to.
		xmlkbtoc.XmlResolver = Nothing
		' cstrLocation must end with a path separator, because the file name is appended directly.
		xmlkbtoc.Load(cstrLocation & "KB_TOC.xml")
		'Get the Contents within nodes in KB_TOC.xml
		'UPGRADE_WARNING: Couldn't resolve default property of object xmlkbtoc.childnodes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		subLoadKBTOCContents(xmlkbtoc.ChildNodes, 0)
		
		
		' No Book_Category text was found, so booltoccat is set. Nothing here sets it back to
		' False.
		If cinttoctotcat = 0 Then
			booltoccat = True
		End If
		
		Dim boolcheckkbbookcat As Boolean
		
		' This is a case-insensitive substring test, so any library whose name contains "My
		' Favorites" takes the favourites branch.
		If InStr(1, gckbKBs(intcurrentkb).Name, "My Favorites", CompareMethod.Text) = 0 Then
			'check whether file exists
			boolcheckkbbookcat = KB_TreeView.bCheckCategoryinKBBookCategories(gstrKBServer & "Docs\" & gckbKBs(intcurrentkb).Name & "\" & "KB_BookCategories.xml")
			' When the check returns True, no categories are loaded. The catch-all step below is
			' also skipped.
			If boolcheckkbbookcat = False Then
				Dim strcatfile As String = cstrLocation & "KB_BookCategories.xml"
				
				If File.Exists(strcatfile) = True Then
					
					xmldoc.XmlResolver = Nothing
					xmldoc.Load(strcatfile)
					subloadKBBookcat(xmldoc.ChildNodes, 0)
				Else
					Dim i As Integer
					' With no category file, every TOC category is offered in the order it was
					' first seen.
					For i = 1 To cinttoctotcat
						
						'If the kb_bookcategories.xml file is not present then bring all the categories
						cintTotalCat = cintTotalCat + 1
						ReDim Preserve castrCategories(cintTotalCat)
						castrCategories(cintTotalCat) = New CCatinfo
						castrCategories(cintTotalCat).categoryname = cstrtoccat(i)
					Next i
				End If
			End If
			
		Else
			'My Favorites Category
			subloadmyfavcat()
		End If
		
		' Only the last category is tested, when there is one.
		If cintTotalCat > 0 AndAlso castrCategories(cintTotalCat).categoryname = "Other Category" Then
			checkmercury = True
		End If
		
		If boolcheckkbbookcat = False Then
			' checkmercury may already be True from its setter or an earlier call. In that case
			' the last category is dropped when it has no books, whatever its name.
			If checkmercury = True Then
				If castrCategories(cintTotalCat).totbookacros = 0 Then
					castrCategories(cintTotalCat) = Nothing
					cintTotalCat = cintTotalCat - 1
				End If
			Else
				' A catch-all category is added only when some book has no category of its own.
				If checkbooksetforothercat() = True Then
					cintTotalCat = cintTotalCat + 1
					ReDim Preserve castrCategories(cintTotalCat)
					castrCategories(cintTotalCat) = New CCatinfo
					castrCategories(cintTotalCat).categoryname = "Other Category"
				End If
			End If
		End If
		Exit Sub
		
ErrHand1: 
		Exit Sub
ErrHand: 
		gstrMsg = objResource.getString("str" & gERR_LOADING_KB_CONTENTS) & " "
		gstrMsg = gstrMsg & ": " & Err.Description
		MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "CKbuilder::subLoadKBTOC")
	End Sub
	
	''' <summary>
	''' Walks the TOC tree depth-first. Book_Acro, Book_Folder, Book_File and Book_Category apply to
	''' the book whose Book_Name came last, so they must follow it in document order. Failing steps
	''' are skipped by Resume Next. This includes fields that come before any Book_Name.
	''' </summary>
	Private Sub subLoadKBTOCContents(ByRef rNodes As System.Xml.XmlNodeList, ByVal Indent As Short)
		
		On Error Resume Next
		
		Dim bolcat As Boolean
		Dim i As Integer
        Dim strnodevalue As String
        Dim rNode As System.Xml.XmlNode
		Indent = Indent + 2
		
		
		'For Loop to loop thru all the child nodes
		For Each rNode In rNodes
			'UPGRADE_WARNING: Couldn't resolve default property of object rNode.NodeType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If rNode.NodeType = System.Xml.XmlNodeType.Text Then 'xmlnode.nodetype = 3 means text type...
				
				'UPGRADE_WARNING: Couldn't resolve default property of object rNode.ParentNode.Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Dim strparentnodename As String = rNode.ParentNode.Name
                'UPGRADE_WARNING: Couldn't resolve default property of object rNode.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                strnodevalue = rNode.Value
                strnodevalue = funReplaceCharacters(strnodevalue)
				Select Case strparentnodename
					Case "KB_Platform"
                        cstrPlatform = strnodevalue
                    Case "KB_Variation"
                        cstrVariation = strnodevalue
                    Case "KB_ID"
                        cstrID = strnodevalue
                    Case "KB_Date"
                        cstrBuildDate = strnodevalue
                    Case "Book_Name"
                        cintBooks = cintBooks + 1
                        'UPGRADE_WARNING: Lower bound of collection caBookFiles has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-9CD9-4C8D-A7EB-6831A8963720"'
                        ReDim Preserve caBookFiles(cintBooks)
                        Dim istartbook As Integer
                        ' This fills every empty slot, including 0, so TOC books sit at 1 to
                        ' cintBooks over a slot-0 placeholder.
                        For istartbook = 0 To cintBooks
                            If caBookFiles(istartbook) Is Nothing Then
                                caBookFiles(istartbook) = New CBook
                            End If
                        Next
                        caBookFiles(cintBooks).Name = strnodevalue
                    Case "Book_Acro"
                        caBookFiles(cintBooks).Acro = strnodevalue
                    Case "Book_Folder"
                        caBookFiles(cintBooks).Folder = strnodevalue
                    Case "Book_File"
                        caBookFiles(cintBooks).File = strnodevalue
                    Case "Book_Category"

                        If cinttoctotcat <> 0 Then
                            ' Slot 0 is empty and never matches. The comparison is case-sensitive,
                            ' so "Tools" and "tools" count as two categories.
                            For i = 0 To UBound(cstrtoccat)
                                If String.Compare(cstrtoccat(i), strnodevalue) = 0 Then
                                    bolcat = True
                                    Exit For
                                Else
                                    bolcat = False
                                End If
                            Next
                        End If

                        If bolcat = False Then
                            cinttoctotcat = cinttoctotcat + 1
                            ReDim Preserve cstrtoccat(cinttoctotcat)
                            cstrtoccat(cinttoctotcat) = strnodevalue
                        End If
                        ' This runs even when the category was already listed.
                        caBookFiles(cintBooks).Categories = strnodevalue

                End Select

			End If
			
			'UPGRADE_WARNING: Couldn't resolve default property of object rNode.NodeType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If rNode.NodeType = System.Xml.XmlNodeType.Element Then 'if element has attributes
				'UPGRADE_WARNING: Couldn't resolve default property of object rNode.Attributes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GetAttributes(rNode.Attributes, cintBooks)
			End If

            ' write the xml data files to the subnodes if present
            If rNode.HasChildNodes Then
                subLoadKBTOCContents(rNode.ChildNodes, Indent)
            End If
		Next rNode
	End Sub
	
	
	Private Sub GetAttributes(ByRef rxml_namedNodeMap As System.Xml.XmlNamedNodeMap, ByVal vintBook As Short)
		
		On Error Resume Next
		
		Dim i As Integer
        Dim strattvalue As String
        Dim xml_att As System.Xml.XmlAttribute
		For i = 0 To rxml_namedNodeMap.Count - 1 'each attridute
			xml_att = CType(rxml_namedNodeMap.Item(i), System.Xml.XmlAttribute)
			'********************************************************************************************
			'****Code for traversing special characters in bellelia XML TOC file
			'UPGRADE_WARNING: Couldn't resolve default property of object xml_att.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            strattvalue = xml_att.Value
            strattvalue = funReplaceCharacters(strattvalue)
			'********************************************************************************************
			
			
			'UPGRADE_WARNING: Couldn't resolve default property of object xml_att.Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If xml_att.Name = "id" Then
				'UPGRADE_WARNING: Lower bound of collection caBookFiles has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-9CD9-4C8D-A7EB-6831A8963720"'
				caBookFiles(vintBook).ID = strattvalue
			ElseIf xml_att.Name = "type" Then 
				' A "type" attribute also marks the book as having no sub-nodes.
				caBookFiles(vintBook).FileType = strattvalue
				caBookFiles(vintBook).HasSubNodes = False
			End If
			
		Next 
		
		
	End Sub
	
	''' <summary>
	''' This sub has no handler, so its errors reach subLoadKBTOC and end it silently. A category is
	''' kept only if the TOC lists it, or it is "Other Category", and it is not already kept. Its book
	''' acros go to the kept category of its name, so those of a category not kept are dropped.
	''' </summary>
	Private Sub subloadKBBookcat(ByRef rnodes As System.Xml.XmlNodeList, ByVal indent As Integer)
		
		indent = indent + 2
        Dim rnode As System.Xml.XmlNode

		'For Loop to loop thru all the child nodes
		For Each rnode In rnodes
			'UPGRADE_WARNING: Couldn't resolve default property of object rnode.NodeType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If rnode.NodeType = System.Xml.XmlNodeType.Text Then 'xmlnode.nodetype = 3 means text type...
				
				'UPGRADE_WARNING: Couldn't resolve default property of object rnode.ParentNode.Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Dim strparentnodename As String = rnode.ParentNode.Name
                Dim strnodevalue As String

                Dim boolintoc As Boolean
				Dim booldup As Boolean
				'UPGRADE_WARNING: Couldn't resolve default property of object rnode.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				strnodevalue = rnode.Value
				strnodevalue = funReplaceCharacters(strnodevalue)
				Select Case strparentnodename
					''''''''''''''''''''''''''''''''''''''
					'search for the categories which are present in the KB toc
                    ''''''''''''''''''''''''''''''''''''''
                    Case "CategoryName"
                        cstrbookcat = strnodevalue
                        If booltoccat = True Then

                            boolintoc = CheckforCategory(strnodevalue)
                            booldup = checkforDupCategory(strnodevalue)
                            If boolintoc = True And booldup = False Then
                                cintTotalCat = cintTotalCat + 1
                                ReDim Preserve castrCategories(cintTotalCat)
                                castrCategories(cintTotalCat) = New CCatinfo
                                castrCategories(cintTotalCat).categoryname = strnodevalue
                            End If
                        Else
                            boolintoc = CheckforCategory(strnodevalue)
                            booldup = checkforDupCategory(strnodevalue)
                            If boolintoc = True And booldup = False Then
                                cintTotalCat = cintTotalCat + 1
                                ReDim Preserve castrCategories(cintTotalCat)
                                castrCategories(cintTotalCat) = New CCatinfo
                                castrCategories(cintTotalCat).categoryname = strnodevalue
                            End If
                        End If
                    Case "BookAcro"
                        'UPGRADE_WARNING: Couldn't resolve default property of object castrCategories().bookacros. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Dim i As Integer
                        For i = 1 To cintTotalCat
                            If String.Compare(castrCategories(i).categoryname, cstrbookcat) = 0 Then
                                castrCategories(i).bookacros = strnodevalue
                            End If
                        Next i
                End Select

			End If
			
            ' write the xml data files to the subnodes if present
            If rnode.HasChildNodes Then
                'UPGRADE_WARNING: Couldn't resolve default property of object rnode.ChildNodes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                subloadKBBookcat(rnode.ChildNodes, indent)
            End If
		Next rnode
	End Sub
	
	''' <summary>
	''' The favourites library gets a single "Other Category" that holds the acro of every book. If
	''' it gets none, subLoadKBTOC drops it again.
	''' </summary>
	Private Sub subloadmyfavcat()
		
		On Error GoTo ErrHand
		
		cintTotalCat = cintTotalCat + 1
		ReDim Preserve castrCategories(cintTotalCat)
		castrCategories(cintTotalCat) = New CCatinfo
		castrCategories(cintTotalCat).categoryname = "Other Category"
		Dim i As Integer
		' This reads books 1 to NumOfBooks, matching the 1-based storage of the TOC loader.
		For i = 1 To NumOfBooks
			
			'UPGRADE_WARNING: Lower bound of collection caBookFiles has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-9CD9-4C8D-A7EB-6831A8963720"'
			castrCategories(cintTotalCat).bookacros = caBookFiles(i).Acro
		Next i
		
		Exit Sub
ErrHand: 
		MsgBox(Err.Description, MsgBoxStyle.Information, "CKbuilder::subloadmyfavcat")
	End Sub
	
	Private Function checkbooksetforothercat() As Boolean
		
		Dim i As Integer
		
		For i = 1 To cintBooks
            'UPGRADE_WARNING: Lower bound of collection caBookFiles has changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE5-9CD9-4C8D-A7EB-6831A8963720"'
            If caBookFiles(i).totalcategories = 0 Then
                checkbooksetforothercat = True
                Exit Function
            End If
		Next i
		checkbooksetforothercat = False
		
	End Function
	
	Private Function CheckforCategory(ByVal strcategory As String) As Boolean
		
		Dim i As Integer
		
		On Error GoTo ErrHand
		
		' The catch-all name is always accepted, even when no book uses it.
		If strcategory = "Other Category" Then
			CheckforCategory = True
			Exit Function
		End If
		For i = 1 To cinttoctotcat
			
			' Exact, case-sensitive match. If an error occurs, the message is shown and False is
			' returned.
			If cstrtoccat(i) = strcategory Then
				CheckforCategory = True
				Exit Function
			End If
		Next i
		CheckforCategory = False
		Exit Function
		
ErrHand: 
		MsgBox(Err.Description, MsgBoxStyle.Information, "CKbuilder::CheckforCategory")
	End Function
	
	Private Function checkforDupCategory(ByVal strcategory As String) As Boolean
		
		Dim i As Integer
		
		On Error GoTo ErrHand
		
		For i = 1 To cintTotalCat
			
			' Comparing from index 1 skips the empty slot 0. On error this returns False, which
			' lets a duplicate through.
			If String.Compare(castrCategories(i).categoryname, strcategory) = 0 Then
				checkforDupCategory = True
				Exit Function
			End If
		Next i
		checkforDupCategory = False
		Exit Function
		
ErrHand: 
		MsgBox(Err.Description, MsgBoxStyle.Information, "CKbuilder::checkforDupCategory")
	End Function
End Class
