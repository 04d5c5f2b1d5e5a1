Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' User control that shows the favorites tree. It keeps the tree in step with the favorites TOC and
''' book XML files, and raises navigatepage with the file and bookmark to open.
''' </summary>
Public Class CKB_Fav

    Private WithEvents mobjFrmAddNode As frmAddNode

    'Event variable for navigating Page
    Public Event navigatepage(ByVal spath As String, ByVal sbookmark As String)
    'Occurs when a keyword is added to a node
    Public Event evtKeyWordsAdded(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtDeletedFavNode(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtLocateInContents(ByVal Sender As Object, ByVal e As System.EventArgs)
    'for updating selected favorites 
    Public Event evtUpdateFavorites(ByVal Sender As Object, ByVal e As System.EventArgs)

    'Holds the KB TOC DOM
    Private mobjKBTOCDOM As System.Xml.XmlDocument

    'Holds the KB Book DOM
    Private mobjKBBookDOM As System.Xml.XmlDocument

    ''' <summary>
    ''' Whether node icons are shown. It is stored in the registry under ShowIcons.
    ''' </summary>
    Private mbShowIcons As Boolean

    ''' <summary>
    ''' While True, tvFav_AfterExpand does not load children, so code that rebuilds nodes is not
    ''' disturbed.
    ''' </summary>
    Private mbSwapping As Boolean

    'Const
    Private Const msKB_FAV_HELP_FULL_LINK As String = "KBT@kb@KB_Help@kb@Using Favorites Tab"
    Private Const msKB_FAV_FNF_FULL_LINK As String = "KBT@kb@KB_Help@kb@Troubleshooting@kb@Favorites Link Not Found"

    '**********************************************************************************
    '
    ' Const Name  : msFRAME_CONTENTS
    ' Purpose     : This constant used for getting syncronized
    '               tree of the contents in KB. Syncronizing
    '               will happen only, if the frame id passed to contents is "FRAME_CONTENTS"
    '
    '***********************************************************************************
    Private Const msFRAME_CONTENTS As String = "FRAME_CONTENTS"

#Region "TOC related contants"

    'To get a node list for all Book nodes.
    Private Const msBOOK_NAMES_QUERY As String = "/KB_Master/KB_Books/Book"

    Private Const msBOOK_H1_QUERY As String = "/Book_Master/Book_Headings/Heading [@level = 'H1']"

    '**********************************************************************************
    '
    ' Const Name  : msTAG_HEADING
    ' Purpose     : To get the tag name used in Book XML file for headings
    '               
    ' NOTE :
    '        This constant used in Toc xml is changed to "Book_Heading". Now
    '        it works properly each time when departmental version is selected.
    '        Defect 987 has its origin.
    '***********************************************************************************
    Private Const msTAG_HEADING As String = "Heading"

    'To get node name for Book node
    Private Const msTAG_BOOK_NAME As String = "Book_Name"

    'To get node name for Book node
    Private Const msTAG_BOOK_ACRO As String = "Book_Acro"

    'To get node name for book file node
    Private Const msTAG_BOOK_FILE As String = "Book_File"

    'To get file type attribute for Book node
    Private Const msTAG_BOOK_ATT_TYPE As String = "type"

    'To get file type attribute for Book node
    Private Const msTAG_HEADING_ATT_TYPE As String = "type"

    'To get node name for Heading node
    Private Const msTAG_HNAME As String = "HName"

    'To get node name for Heading file
    Private Const msTAG_HFILE As String = "HFile"

    'To get file type
    Private Const msFILE_TYPE_FULL_LINK As String = "FullLink"
#End Region

    'To field it as 0
    Private Const msLOADING_NODE_TAG As String = "0"

#Region "User Favorite - Top Node from Reports using this"
    ''' While fixing defect 1876 (Favorites are created with a "familiar" Display Text, = displayed in favorites). In technical design it is proposed to use a top level heading named "User Favorite". 
    ''' Reports module is using this node in populating user favorites with "User Favorites Verification Reports" top node. 

    'To field it as User Favorites Verification Reports
    Private Const msUSERFAVORITE_VERIF_REPORTS As String = "User Favorites Verification Reports"
#End Region

    'Resize object
    Private mobjResizeCtl As CResizeControls

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Runs after InitializeComponent so the resource captions replace the designer texts.
        UserControl_Initialize()
    End Sub

    'Raises the keywords added event of the control
    Private Sub mobjFrmAddNode_evtKeyWordAdded() Handles mobjFrmAddNode.evtKeyWordAdded
        Try
            ' Forwards the dialog's keyword event to the host.
            RaiseEvent evtKeyWordsAdded(Me, Nothing)
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.Exclamation, "KB_Favorites::mobjFrmAddNode_evtKeyWordAdded()")
        End Try
    End Sub

#Region "TreeView Events"
    Private Sub tvFav_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_MouseMoveEvent)
#Region "Variable Declaration"
        Dim objPoint As Point
        Dim CursorPos As POINTAPI
        Dim lngRetVal As Integer     'get cursor's location
        Dim node As TreeNode
#End Region


        Try
            'clear the tooltip text
            Me.ToolTip1.SetToolTip(Me.tvfav, Nothing)

            'get coordinates of the cursor. return 1 is successful.
            lngRetVal = GetCursorPos(CursorPos)

            If lngRetVal = 1 Then

                objPoint = Me.tvfav.PointToClient(New Point(eventArgs.x, eventArgs.y))

                'Get the node from the position and assign it as a 
                'tooltip text
                node = Me.tvfav.GetNodeAt(objPoint)

                If Not node Is Nothing Then
                    Me.ToolTip1.SetToolTip(Me.tvfav, node.Text)
                End If

            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_TVFAV_MMOVEEVENT, "CKB_Fav::tvFav_MouseMoveEvent", MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

    End Sub
#End Region

#Region "Private Methods"

    '*
    'This function initializes the Create and Maintain User Favorites module.
    'It sets the default values and the captions of the controls from the resources.
    '*
    Private Sub UserControl_Initialize()
        Try
            mbShowIcons = True
            mbSwapping = False

            SetResource()

            cmdAdd.Text = objResource.getString("str" & gIDS_ADD.ToString)
            cmdDelete.Text = objResource.getString("str" & gIDS_DELETE.ToString)
            cmdRename.Text = objResource.getString("str" & gIDS_RENAME.ToString)
            lblfavorites.Text = objResource.getString("str" & gIDS_FAV.ToString)
            frmOrg.Text = objResource.getString("str" & gIDS_ORGANIZE.ToString)
            mnuCopyReferenceLink.Text = objResource.getString("str7562")
            MnuHelp.Text = objResource.getString("str7563")
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.OkOnly, "CKB_FAV::UserControl_Initialize")
        End Try
    End Sub

    '
    'This function adjusts the controls size as per resize functionality.
    '@param	lngCtlWidth	as Integer	:Treeview width	
    '@param	lngCtlHeight	as integer	:Treeview height
    '
    '@return  Nothing.
    '*
    Private Sub AdjustControls(ByVal lngCtlWidth As Integer, ByVal lngCtlHeight As Integer)
        Dim intResizeFlag As Short
        Dim lngDeltaX As Integer
        Dim lngDeltaY As Integer
        Dim lngHeight As Integer
        Dim lngLeft As Integer
        Dim lngTop As Integer
        Dim lngWidth As Integer
        Dim objCtl As System.Windows.Forms.Control
        Dim sKey As String

        Try
            If mobjResizeCtl Is Nothing Then
                Exit Sub
            End If

            ' A minimum of 0 means no limit. Otherwise sizes below the minimum are raised to it
            ' before the deltas are worked out.
            If mobjResizeCtl.MinWidth <> 0 AndAlso lngCtlWidth < mobjResizeCtl.MinWidth Then
                lngCtlWidth = mobjResizeCtl.MinWidth
            End If

            If mobjResizeCtl.MinHeight <> 0 AndAlso lngCtlHeight < mobjResizeCtl.MinHeight Then
                lngCtlHeight = mobjResizeCtl.MinHeight
            End If

            ' Deltas are in twips from the last size. Example: width going from 4000 to 4500 twips
            ' adds 500 to the width of controls with flag 16 and to the left of controls with flag
            ' 1.
            lngDeltaX = lngCtlWidth - mobjResizeCtl.PrevCX
            lngDeltaY = lngCtlHeight - mobjResizeCtl.PrevCY

            ' The first call, with PrevCX still 0, only records the size, and an unchanged size
            ' moves nothing.
            If Not (mobjResizeCtl.PrevCX = 0) And Not (lngDeltaX = 0 And lngDeltaY = 0) Then
                For Each objCtl In Me.Controls
                    sKey = objCtl.Name & objCtl.Tag
                    ' The flags are keyed by Name & Tag. A value of -1 leaves the control alone.
                    ' Bits: 1 moves left, 2 moves top, 4 centres on the form, 16 widens and 32
                    ' grows taller.
                    intResizeFlag = CShort(mobjResizeCtl(sKey))

                    If intResizeFlag <> -1 Then
                        lngLeft = CInt(VB6.PixelsToTwipsX(objCtl.Left))
                        lngWidth = CInt(VB6.PixelsToTwipsX(objCtl.Width))
                        lngTop = CInt(VB6.PixelsToTwipsY(objCtl.Top))
                        lngHeight = CInt(VB6.PixelsToTwipsY(objCtl.Height))

                        If (intResizeFlag And 16) <> 0 Then
                            lngWidth = lngWidth + lngDeltaX
                        End If
                        If (intResizeFlag And 1) <> 0 Then
                            lngLeft = lngLeft + lngDeltaX
                        End If
                        If (intResizeFlag And 32) <> 0 Then
                            lngHeight = lngHeight + lngDeltaY
                        End If
                        If (intResizeFlag And 2) <> 0 Then
                            lngTop = lngTop + lngDeltaY
                        End If
                        If (intResizeFlag And 4) <> 0 AndAlso Not objCtl.FindForm() Is Nothing Then
                            lngLeft = CInt((VB6.PixelsToTwipsX(objCtl.FindForm().Width) - lngWidth) / 2)
                        End If

                        objCtl.Left = CInt(VB6.TwipsToPixelsX(lngLeft))
                        objCtl.Width = CInt(VB6.TwipsToPixelsX(lngWidth))
                        objCtl.Top = CInt(VB6.TwipsToPixelsY(lngTop))
                        objCtl.Height = CInt(VB6.TwipsToPixelsY(lngHeight))
                    End If
                Next
            End If

            mobjResizeCtl.PrevCX = lngCtlWidth
            mobjResizeCtl.PrevCY = lngCtlHeight
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ADJUSTCONTROLS, "CKB_Fav::AdjustControls", MsgBoxStyle.Critical)
        End Try
    End Sub

    '
    'This function enables or disables the refreshing of the tree control.
    '@param	bEnabled	as Boolean	:Check for refresh enable	
    '
    '@return  Nothing.
    '*
    Private Sub Redraw(ByVal bEnabled As Boolean)
        Try
            If Not bEnabled Then
                tvfav.BeginUpdate()
            Else
                tvfav.EndUpdate()
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_REDRAW, "CKB_Fav::Redraw", MsgBoxStyle.Critical)
        End Try
    End Sub

    '
    'This function updates the UI depending on the selected node in the treeview.
    '
    '@return  Nothing.
    '*
    Private Sub UpdateUI()
        Dim objTag As Object
        Dim objContent As KB_Utilities.CContent

        ' All actions start disabled and are turned on only as the selected node's position
        ' allows. With no selection, every action stays off.
        Try
            cmdMoveDown.Enabled = False
            cmdMoveUp.Enabled = False
            cmdPromote.Enabled = False
            cmdDemote.Enabled = False
            cmdDelete.Enabled = False
            cmdRename.Enabled = False
            mnuCopyReferenceLink.Enabled = False

            If tvfav.SelectedNode Is Nothing Then
                Exit Sub
            End If

            cmdDelete.Enabled = True
            cmdRename.Enabled = True
            mnuCopyReferenceLink.Enabled = True

            objContent = New KB_Utilities.CContent

            With tvfav.SelectedNode
                If Not .Parent Is Nothing Then
                    If .Parent.GetNodeCount(False) > 1 Then
                        cmdMoveDown.Enabled = True
                        cmdMoveUp.Enabled = True
                    End If
                ElseIf Not .NextNode Is Nothing Or Not .PrevNode Is Nothing Then
                    cmdMoveDown.Enabled = True
                    cmdMoveUp.Enabled = True
                End If

                If ShowIcons Then
                    .SelectedImageIndex = glngSELECTED_IMG
                End If

                ' Moving up needs a previous sibling and moving down needs a next one, whatever
                ' was enabled above.
                If .PrevNode Is Nothing Then
                    cmdMoveUp.Enabled = False
                End If

                If .NextNode Is Nothing Then
                    cmdMoveDown.Enabled = False
                End If

                objTag = .Tag
                If Not objTag Is Nothing Then
                    ' Demoting puts a node under its previous sibling, so it needs one. An H3
                    ' cannot go deeper.
                    If Not TypeOf objTag Is CBook Then
                        cmdPromote.Enabled = True
                        If objTag.Level <> "H3" And Not .PrevNode Is Nothing Then
                            cmdDemote.Enabled = True
                        End If
                    ElseIf Not .PrevNode Is Nothing Then
                        cmdDemote.Enabled = True
                    End If
                End If

                'The reports top node can not be promoted or demoted
                If .Text = msUSERFAVORITE_VERIF_REPORTS Then
                    cmdPromote.Enabled = False
                    cmdDemote.Enabled = False
                End If

                If Not .Parent Is Nothing Then
                    If .Parent.Text = msUSERFAVORITE_VERIF_REPORTS Then
                        cmdMoveUp.Enabled = False
                        cmdMoveDown.Enabled = False
                        cmdPromote.Enabled = False
                        cmdDemote.Enabled = False
                    End If
                End If

                ' A root node has no level above it to be promoted to.
                If .Parent Is Nothing Then
                    cmdPromote.Enabled = False
                End If
            End With
        Catch objExp As Exception
            GNShowErrorMessage(gERR_UPDATE_UI_OBJECTS, "CKB_Fav::UpdateUI", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '
    'This function returns the image index for the given node.
    '@param	robjBookHead	as TreeNode	:Root node.	
    '
    '@return  Integer	: Image Index of the node.
    '*
    Private Function GetImageIndex(ByRef robjBookHead As TreeNode) As Integer
        Dim sNodes() As String
        Dim sFullPath As String

        Try
            sFullPath = robjBookHead.FullPath
            ' Depth is counted by splitting FullPath on a backslash. Example: "Guide\Intro\Setup"
            ' has 3 parts and gets image 2. Paths deeper than four parts return 0.
            sNodes = sFullPath.Split("\"c)

            If sNodes.Length = 1 Then
                GetImageIndex = glngBOOK_IMG
                Exit Function
            End If
            If sNodes.Length = 2 Then
                GetImageIndex = glngH1_IMG
                Exit Function
            End If
            If sNodes.Length = 3 Then
                GetImageIndex = glngH2_IMG
                Exit Function
            End If
            If sNodes.Length = 4 Then
                GetImageIndex = glngH3_IMG
                Exit Function
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETIMAGEINDEX, "CKB_Fav::UpdateUI", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '
    'This function retrieves the image from the image list and assigns it to 
    'the passed node.
    '@param	robjNode	as TreeNode	:Node.	
    '*
    Private Sub AssignImageToNode(ByRef robjNode As TreeNode)
        Try
            If robjNode Is Nothing Or Not ShowIcons Then
                Exit Sub
            End If

            Dim lngImageIndex As Integer = GetImageIndex(robjNode)
            If lngImageIndex <> -1 Then
                robjNode.ImageIndex = lngImageIndex
            End If
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    '
    'This function assigns the images to the treeview.
    '@param	robjNode	as TreeNode	:Root node.	
    '
    '@return  Nothing.
    '*
    Private Sub AssignImageToTree(ByRef robjNode As TreeNode)
        Dim lngIndex As Integer
        Dim objNode As TreeNode

        Try
            If robjNode Is Nothing Then
                Exit Sub
            End If

            lngIndex = robjNode.FirstNode.Index
            Do
                objNode = tvfav.Nodes(lngIndex)
                If objNode.Tag <> "0" Then
                    AssignImageToNode(objNode)
                End If

                If objNode.GetNodeCount(False) > 0 Then
                    AssignImageToTree(objNode.FirstNode)
                End If

                If lngIndex = robjNode.LastNode.Index Then
                    Exit Do
                End If
                lngIndex = objNode.NextNode.Index
            Loop
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ASSIGNIMAGETOTREE, "CKB_Fav::AssignImageToTree", MsgBoxStyle.Critical)
        End Try
    End Sub

    '*
    'This function returns the path of the given book file in the
    'favorites location.
    '
    '@return  String: Book file path with the favorites location.
    '*
    Private Function GetFavBookPath(ByVal sBookFileName As String) As String
        Dim sPath As String

        Try
            Dim objFavorites As New KB_Utilities.CFavorites
            sPath = Nothing

            Dim sLocation As String = objFavorites.Location
            ' An empty favorites location leaves just the file name. Otherwise a backslash is
            ' added only if the location does not already end with one.
            If sLocation <> vbNullString Then
                sPath = sLocation
                If Strings.Right(sLocation, 1) <> "\" Then
                    sPath &= "\"
                End If
            End If

            sPath &= sBookFileName
        Catch objExp As Exception
            sPath = Nothing
            GNShowErrorMessage(gERR_GETFAVBOOKPATH, "CKB_Fav::GetFavBookPath", MsgBoxStyle.Critical)
        End Try

        Return sPath
    End Function

    '*
    'This function returns the Contents TOC XML file path
    'in the favorites location.
    '
    '@return  String: Context TOC XML file path with favorites location.
    '*
    Private Function GetFavKBTOCPath() As String
        Dim sPath As String

        Try
            Dim objFavorites As New KB_Utilities.CFavorites
            sPath = Nothing

            Dim sLocation As String = objFavorites.Location
            If sLocation <> vbNullString Then
                sPath = sLocation
                If Strings.Right(sLocation, 1) <> "\" Then
                    sPath &= "\"
                End If
            End If

            sPath &= "KB_TOC.xml"
        Catch objExp As Exception
            sPath = Nothing
            GNShowErrorMessage(gERR_GETFAVKBTOCPATH, "CKB_Fav::GetFavKBTOCPath", MsgBoxStyle.Critical)
        End Try

        Return sPath
    End Function

    '*
    'This function reloads the TOC XML DOM, so that the lastest information will be
    ' in DOM and can be used for latest changes done by favorites, 
    '
    '@return  Boolean	   : Success
    '					   : Failure
    '*
    Private Function ReloadTOCXML() As Boolean
        Dim objWebInfo As KB_Utilities.cWebInfo
        Dim bResult As Boolean

        Try
            bResult = False

            ' A new DOM is made on every reload and external resolution is turned off. A missing
            ' file leaves it empty.
            mobjKBTOCDOM = New System.Xml.XmlDocument
            mobjKBTOCDOM.XmlResolver = Nothing

            Dim sTOCPath As String = GetFavKBTOCPath()
            If sTOCPath = vbNullString Then
                bResult = False
                GNShowErrorMessage(gERR_KB_FAV_LOCATION, "CKB_Fav::ReloadTOCXML", MsgBoxStyle.Information)
            End If

            Try
                objWebInfo = New KB_Utilities.cWebInfo
                If objWebInfo.CheckFileExists(sTOCPath) Then
                    mobjKBTOCDOM.Load(sTOCPath)
                End If
            Catch objLoadExp As Exception
                bResult = False
                GNShowErrorMessage(gERR_LOAD_KBTOC, "CKB_Fav::ReloadTOCXML", MsgBoxStyle.Information)
            End Try

            ' Failures above are shown to the user, but the result is still True and the DOM may
            ' be empty, so callers then find no books.
            bResult = True
        Catch objExp As Exception
            bResult = False
            GNShowErrorMessage(gERR_RELOADTOCXML, "CKB_Fav::ReloadTOCXML", MsgBoxStyle.Information)
        End Try

        Return bResult
    End Function

    '*
    'This function clears the tree, reloads the KB TOC XML and loads the book nodes.
    '
    '@return  True	  : Success
    '		 : False : Failure
    '*
    Private Function LoadKBTOC() As Boolean
        Dim bSuccess As Boolean
        Dim bResult As Boolean

        Try
            bResult = False
            bSuccess = True

            ' The tree is cleared before the reload, so it stays empty if loading fails.
            tvfav.Nodes.Clear()

            bSuccess = ReloadTOCXML()
            If bSuccess Then
                bSuccess = LoadBookNodes()
            End If

            bResult = bSuccess
        Catch objExp As Exception
            GNShowErrorMessage(gERR_LOADKBTOC, "CKB_Fav::LoadKBTOC", MsgBoxStyle.Information)
        End Try

        Return bResult
    End Function

    '*
    'This function creates the book object by parsing the KB TOC DOM and extracting information
    'of the given book node xml node. 
    '
    '@param     roBookNode : The Book Node XML 
    '@return    CBook object	: Success, consists of information retrieved from book node xml node
    '		    : Nothing if failure
    '*
    Private Function GetBookObject(ByRef robjNodeBook As System.Xml.XmlNode) As CBook
        Dim objBook As CBook
        Dim objChild As System.Xml.XmlNode

        Try
            If robjNodeBook Is Nothing Then
                GetBookObject = Nothing
                Exit Function
            End If

            objBook = New CBook

            For Each objChild In robjNodeBook.ChildNodes
                With objChild
                    If .Name = msTAG_BOOK_NAME Then
                        ' Only the name passes through GNCheckSpecialCharacters, while Acro and
                        ' File are kept as written.
                        objBook.Name = GNCheckSpecialCharacters(.InnerText)
                    ElseIf .Name = msTAG_BOOK_ACRO Then
                        objBook.Acro = .InnerText
                    ElseIf .Name = msTAG_BOOK_FILE Then
                        objBook.File = .InnerText
                        ' The file type is taken only when Book_File has exactly one attribute.
                        ' Otherwise it stays Nothing and the book is treated as a normal book.
                        If .Attributes.Count = 1 Then
                            objBook.FileType = .Attributes.Item(0).InnerText
                        Else
                            objBook.FileType = Nothing
                        End If
                    End If
                End With
            Next

            GetBookObject = objBook
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETBOOKOBJECT, "CKB_Fav::GetBookObject", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function creates the Heading (H1/H2/H3) object by parsing the KB Book DOM 
    'and extracting information of the given heading  node xml node. 
    '
    '@param     robjHeadingNode : The given heading node XML as xml document node
    '@return    CHeadings object	: Success, consists of information retrieved from heading node xml node
    '		    : Nothing if failure
    '*
    Private Function GetHeadingObject(ByRef robjHeadingNode As System.Xml.XmlNode) As CHeadings
        Dim objAttribute As System.Xml.XmlAttribute
        Dim objChild As System.Xml.XmlNode
        Dim objHeading As CHeadings

        Try
            If robjHeadingNode Is Nothing Then
                GetHeadingObject = Nothing
                Exit Function
            End If

            objHeading = New CHeadings

            If Not robjHeadingNode.ParentNode Is Nothing Then
                ' A Heading element carries its own type. For any other element the type is read
                ' from its parent.
                If robjHeadingNode.Name = msTAG_HEADING Then
                    objAttribute = robjHeadingNode.Attributes.GetNamedItem(msTAG_HEADING_ATT_TYPE)
                Else
                    objAttribute = robjHeadingNode.ParentNode.Attributes.GetNamedItem(msTAG_HEADING_ATT_TYPE)
                End If

                If Not objAttribute Is Nothing Then
                    objHeading.FileType = objAttribute.InnerText
                End If
            End If

            For Each objChild In robjHeadingNode.ChildNodes
                With objChild
                    If .Name = msTAG_HNAME Then
                        objHeading.Name = GNCheckSpecialCharacters(.InnerText)
                    ElseIf .Name = msTAG_HFILE Then
                        objHeading.File = .InnerText
                        If .Attributes.Count = 1 Then
                            objHeading.BookMark = .Attributes.Item(0).InnerText
                        End If
                    End If
                End With
            Next

            GetHeadingObject = objHeading
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETHEADINGOBJECT, "CKB_Fav::GetHeadingObject", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function returns the xpath query for the heading nodes based on its type.
    ' H1 heading has the query to select the child nodes of that particular book
    ' H2 heading has the query to select the child nodes of that selected H1 
    ' H3 heading has the query to select the child nodes of that selected H2 
    '
    '@param     robjBookHeading	: Book Heading object, either H1 type or CBook type
    '@param     robjTreeNode	: the referring tree node
    '@param     rRetLevel	: the corresponding level name. 
    '@return    String	: Success ( query to select the child nodes ), 
    '		    : Nothing if failure
    '*
    Private Function GetH1H2H3Query(ByRef robjBookHeading As Object, ByRef robjTreeNode As TreeNode, ByRef rRetLevel As String) As String
        ' Returns the XPath that selects the children of a book or heading, and sets rRetLevel to
        ' the level of those children. Example: an H1 named "Setup" gives
        ' /Book_Master/Book_Headings/Heading [@level = 'H1' and HName='Setup']/Heading [@level =
        ' 'H2'] with level "H2".
        Try
            Dim objBook As CBook
            Dim objHeading As CHeadings
            Dim sQuery As String = Nothing

            If TypeOf robjBookHeading Is CBook Then
                sQuery = msBOOK_H1_QUERY
                rRetLevel = "H1"
            ElseIf TypeOf robjBookHeading Is CHeadings Then
                If robjBookHeading.Level = "H1" Then
                    If Not robjTreeNode.Parent Is Nothing Then
                        objBook = robjTreeNode.Parent.Tag
                        ' Names go inside single-quoted XPath literals, so they pass through
                        ' GNReplaceSpecialCharacters first.
                        sQuery = "/Book_Master/Book_Headings/Heading [@level = 'H1' and HName='" & GNReplaceSpecialCharacters(robjBookHeading.Name) & "']/Heading [@level = 'H2']"
                        rRetLevel = "H2"
                    End If
                ElseIf robjBookHeading.Level = "H2" AndAlso Not robjTreeNode.Parent Is Nothing AndAlso Not robjTreeNode.Parent.Parent Is Nothing Then
                    objBook = robjTreeNode.Parent.Parent.Tag
                    objHeading = robjTreeNode.Parent.Tag
                    sQuery = "/Book_Master/Book_Headings/Heading [@level = 'H1' and HName='" & GNReplaceSpecialCharacters(objHeading.Name) & "']/Heading [@level = 'H2' and HName='" & GNReplaceSpecialCharacters(robjBookHeading.Name) & "']/Heading [@level = 'H3']"
                    rRetLevel = "H3"
                End If
            End If

            ' For an H3, or when the needed parent nodes are missing, the result is Nothing and
            ' rRetLevel is left unchanged. Callers treat an empty query as "no children".
            GetH1H2H3Query = sQuery
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETH1H2H3QUERY, "CKB_Fav::GetH1H2H3Query", MsgBoxStyle.Information)
            GetH1H2H3Query = Nothing
        End Try
    End Function

    '*
    'This function will load the TOP most nodes. Book nodes, from the KB TOC XML
    ' document. It creates the Book objects and assigns them to the
    ' Tag object of the Book tree node. 
    '
    '@return  True	  : Success
    '		 : False : Failure
    '*
    Private Function LoadBookNodes() As Boolean
        Try
            If mobjKBTOCDOM Is Nothing Then
                LoadBookNodes = False
                Exit Function
            End If

            Dim objBook As CBook
            Dim objBookNode As System.Xml.XmlNode
            Dim objBookNodes As System.Xml.XmlNodeList = mobjKBTOCDOM.SelectNodes(msBOOK_NAMES_QUERY)

            If Not objBookNodes Is Nothing Then
                For Each objBookNode In objBookNodes
                    objBook = GetBookObject(objBookNode)
                    If Not objBook Is Nothing Then
                        Dim objLoadingNode As TreeNode
                        Dim objTreeNode As TreeNode = tvfav.Nodes.Add(objBook.Name)

                        'Books with normal links get a loading node, so that they can be expanded
                        If objBook.FileType = vbNullString Then
                            objLoadingNode = objTreeNode.Nodes.Add("Loading")
                            If Not objLoadingNode Is Nothing Then
                                ' msLOADING_NODE_TAG marks a placeholder, and the literal "0" is
                                ' also compared in AssignImageToTree and RecurseNodes. All three
                                ' must change together.
                                objLoadingNode.Tag = msLOADING_NODE_TAG
                            End If
                        End If

                        objTreeNode.Tag = objBook
                        AssignImageToNode(objTreeNode)
                    End If
                Next
            End If

            LoadBookNodes = True
        Catch objExp As Exception
            GNShowErrorMessage(gERR_LOAD_CHILD_NODE, "CKB_Fav::LoadBookNodes", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'This function will create the child nodes for the given tree node
    'It expects the tag property of the tree node should be CBook or CHeadings object. 
    'It calls appropriated function for the given node.
    'Book  -> LoadH1Node
    'H1, H2, H3 -> LoadH2H3Node
    '
    '@return  Boolean
    '*
    Private Function LoadChildNodes(ByRef robjTreeNode As TreeNode) As Boolean
        Dim objTag As Object

        Try
            objTag = robjTreeNode.Tag
            If Not objTag Is Nothing Then
                If TypeOf objTag Is CBook Then
                    LoadH1Node(robjTreeNode, objTag)
                ElseIf TypeOf objTag Is CHeadings Then
                    LoadH2H3Node(robjTreeNode, objTag)
                End If
            End If

            LoadChildNodes = True
        Catch objExp As Exception
            GNShowErrorMessage(gERR_LOAD_CHILD_NODE, "CKB_Fav::LoadChildNodes", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'This function will create the H1 child nodes for the given book node
    'The book location information is taken from the registry. 
    'ie. fav location is from registry and the book is expected to be copied
    ' in the same location
    '
    '@return  True	  : Success
    '		 : False : Failure
    '*
    Private Function LoadH1Node(ByRef robjTreeNode As TreeNode, ByRef robjBook As CBook) As Boolean
        Try
            If mobjKBBookDOM Is Nothing Then
                LoadH1Node = False
                Exit Function
            End If

            If robjBook Is Nothing Then
                LoadH1Node = False
                Exit Function
            End If

            If robjTreeNode Is Nothing Then
                LoadH1Node = False
                Exit Function
            End If

            If robjBook.FileType <> vbNullString Then
                LoadH1Node = False
                Exit Function
            End If

            Dim objHeading As CHeadings
            Dim objHeadingNode As System.Xml.XmlNode
            Dim objHeadingNodes As System.Xml.XmlNodeList
            Dim objLoadingNode As TreeNode
            Dim objChildNode As TreeNode
            Dim sBookPath As String = GetFavBookPath(robjBook.File)

            If sBookPath <> vbNullString Then
                Try
                    ' mobjKBBookDOM is shared, and every load replaces what an earlier call read.
                    mobjKBBookDOM.Load(sBookPath)
                    objHeadingNodes = mobjKBBookDOM.SelectNodes(msBOOK_H1_QUERY)

                    For Each objHeadingNode In objHeadingNodes
                        objHeading = GetHeadingObject(objHeadingNode)
                        If Not objHeading Is Nothing Then
                            objHeading.Level = "H1"
                            objChildNode = robjTreeNode.Nodes.Add(objHeading.Name)
                            If Not objChildNode Is Nothing Then
                                objLoadingNode = objChildNode.Nodes.Add("Loading")
                                If Not objLoadingNode Is Nothing Then
                                    objLoadingNode.Tag = msLOADING_NODE_TAG
                                End If
                                objChildNode.Tag = objHeading
                                AssignImageToNode(objChildNode)
                            End If
                        End If
                    Next
                Catch objLoadExp As Exception
                    ' The load error is raised again with the book path in message 3033, and the
                    ' outer handler below catches it.
                    Err.Description = GNGetResString(gERR_LOAD_BOOK_XML)
                    Err.Description = Replace(Err.Description, "%s", sBookPath)
                    Err.Number = vbObjectError + gERR_LOAD_BOOK_XML
                    Err.Raise(Err.Number)
                End Try
            End If

            LoadH1Node = True
        Catch objExp As Exception
            GNShowErrorMessage(gERR_LOAD_CHILD_NODE, "CKB_Fav::LoadH1Node", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'This function will create the H2/H3 child nodes for the given heading node.
    'ie..,create h2 node for h1 node, h3 node for h2 node
    ' get the parent's book informaiton
    ' create the query for selecting the child nodes based on the parent.
    'build the heading object and create the child node
    '
    '@return  True	  : Success
    '		 : False : Failure
    '*
    Private Function LoadH2H3Node(ByRef robjTreeNode As TreeNode, ByRef robjHeading As CHeadings) As Boolean
        Dim objBook As CBook
        Dim sRetLevel As String
        Dim objHeading As CHeadings
        Dim objHeadingNode As System.Xml.XmlNode
        Dim objHeadingNodes As System.Xml.XmlNodeList
        Dim objLoadingNode As TreeNode
        Dim objChildNode As TreeNode
        Dim sBookPath As String
        Dim sQuery As String

        Try
            If mobjKBBookDOM Is Nothing Then
                LoadH2H3Node = False
                Exit Function
            End If

            If robjHeading Is Nothing Then
                LoadH2H3Node = False
                Exit Function
            End If

            If robjTreeNode Is Nothing Then
                LoadH2H3Node = False
                Exit Function
            End If

            sQuery = GetH1H2H3Query(robjHeading, robjTreeNode, sRetLevel)
            If sQuery = vbNullString Then
                LoadH2H3Node = False
                Exit Function
            End If

            ' The owning book is one level up for an H1 and two levels up for an H2.
            If robjHeading.Level = "H1" Then
                objBook = robjTreeNode.Parent.Tag
            ElseIf robjHeading.Level = "H2" Then
                objBook = robjTreeNode.Parent.Parent.Tag
            End If

            If objBook Is Nothing Then
                LoadH2H3Node = False
                Exit Function
            End If

            sBookPath = GetFavBookPath(objBook.File)
            If sBookPath <> vbNullString Then
                Try
                    mobjKBBookDOM.Load(sBookPath)
                    objHeadingNodes = mobjKBBookDOM.SelectNodes(sQuery)

                    For Each objHeadingNode In objHeadingNodes
                        objHeading = GetHeadingObject(objHeadingNode)
                        If Not objHeading Is Nothing Then
                            objHeading.Level = sRetLevel
                            objChildNode = robjTreeNode.Nodes.Add(objHeading.Name)
                            If Not objChildNode Is Nothing Then
                                'H3 is the last level, it has no children
                                If sRetLevel <> "H3" Then
                                    objLoadingNode = objChildNode.Nodes.Add("Loading")
                                    If Not objLoadingNode Is Nothing Then
                                        objLoadingNode.Tag = msLOADING_NODE_TAG
                                    End If
                                End If
                                objChildNode.Tag = objHeading
                                AssignImageToNode(objChildNode)
                            End If
                        End If
                    Next
                Catch objLoadExp As Exception
                    Err.Description = GNGetResString(gERR_LOAD_BOOK_XML)
                    Err.Description = Replace(Err.Description, "%s", sBookPath)
                    Err.Number = vbObjectError + gERR_LOAD_BOOK_XML
                    Err.Raise(Err.Number)
                End Try
            End If

            LoadH2H3Node = True
        Catch objExp As Exception
            GNShowErrorMessage(gERR_LOAD_CHILD_NODE, "CKB_Fav::LoadH2H3Node", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'This function will return the last created book node in KB TOC XML
    'The number of book nodes are calculated and returns the last book node
    ' It assumes the order of the node is based on the order of creation of nodes.
    '
    '@return  Object	: Newly created Book node
    '*
    Private Function GetNewBookAdded(ByVal sName As String) As Object
        ' Takes the last Book element in the TOC as the newly added book, which relies on the
        ' repository appending new books at the end of KB_Books.
        Try
            If mobjKBTOCDOM Is Nothing Then
                GetNewBookAdded = Nothing
                Exit Function
            End If

            Dim objBook As CBook
            Dim objBookNode As System.Xml.XmlNode
            Dim objBookNodes As System.Xml.XmlNodeList = mobjKBTOCDOM.SelectNodes(msBOOK_NAMES_QUERY)

            If Not objBookNodes Is Nothing AndAlso objBookNodes.Count > 0 Then
                objBookNode = objBookNodes.Item(objBookNodes.Count - 1)
                objBook = GetBookObject(objBookNode)
                GetNewBookAdded = objBook
                Exit Function
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETNEWBOOKADDED, "CKB_Fav::GetNewBookAdded", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function will return the last created heading node in the book XML
    'of the given parent node. The level of the heading is set when the
    'heading name matches with the given sName.
    ' It assumes the order of the node is based on the order of creation of nodes.
    '
    '@return  Object	: Newly created heading
    '*
    Private Function GetNewHeadingAdded(ByVal sName As String, ByRef robjParentNode As TreeNode) As Object
        ' Takes the last heading under the given parent in the book file as the new one, which
        ' relies on the repository adding new headings at the end. The level is set only if the
        ' name matches sName. An empty match list gives Nothing, and read errors are ignored with
        ' Nothing returned.
        Dim objBook As CBook
        Dim sRetLevel As String

        Try
            If robjParentNode Is Nothing Then
                GetNewHeadingAdded = Nothing
                Exit Function
            End If

            Dim objHeading As CHeadings
            Dim objHeadingNode As System.Xml.XmlNode
            Dim objHeadingNodes As System.Xml.XmlNodeList
            Dim objTag As Object = robjParentNode.Tag

            If Not objTag Is Nothing Then
                Dim sBookPath As String
                Dim sQuery As String = GetH1H2H3Query(objTag, robjParentNode, sRetLevel)

                If TypeOf objTag Is CBook Then
                    objBook = objTag
                ElseIf TypeOf objTag Is CHeadings Then
                    If objTag.Level = "H1" Then
                        objBook = robjParentNode.Parent.Tag
                    ElseIf objTag.Level = "H2" Then
                        objBook = robjParentNode.Parent.Parent.Tag
                    End If
                End If

                If objBook Is Nothing Then
                    Exit Function
                End If

                sBookPath = GetFavBookPath(objBook.File)
                If sBookPath <> vbNullString Then
                    Try
                        mobjKBBookDOM.Load(sBookPath)
                        objHeadingNodes = mobjKBBookDOM.SelectNodes(sQuery)
                        If Not objHeadingNodes Is Nothing Then
                            objHeadingNode = objHeadingNodes.Item(objHeadingNodes.Count - 1)
                            objHeading = GetHeadingObject(objHeadingNode)
                            If Not objHeading Is Nothing AndAlso objHeading.Name = sName Then
                                objHeading.Level = sRetLevel
                            End If
                            GetNewHeadingAdded = objHeading
                            Exit Function
                        End If
                    Catch objLoadExp As Exception
                    End Try
                End If
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETNEWHEADINGADDED, "CKB_Fav::GetNewHeadingAdded", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function will return the complete acro of the given node.
    'It combines the acro streamed from the top-level root node to the 
    'given node. The separator is not added after the node whose handle
    'matches the given handle.
    '
    '@return  String	: the complete acro
    '*
    Private Function GetCompleteAcro(ByRef robjNode As TreeNode, ByVal ptrEndNode As System.IntPtr) As String
        ' Builds the reference link of a node, starting at the root. It uses the book's Acro for a
        ' book and the escaped Name for a heading, joined by "@kb@". Example: book acro "ABC", H1
        ' "Intro", H2 "Setup" gives "ABC@kb@Intro@kb@Setup".
        Dim sAcro As String
        Dim objTag As Object

        Try
            If robjNode Is Nothing Then
                ' Above the root the recursion returns Nothing, which concatenates as an empty
                ' string.
                Return Nothing
            End If

            sAcro = GetCompleteAcro(robjNode.Parent, ptrEndNode)

            objTag = robjNode.Tag
            If Not objTag Is Nothing Then
                If TypeOf objTag Is CBook Then
                    sAcro = sAcro & objTag.Acro
                Else
                    sAcro &= GNReplaceSpecialCharacters(objTag.Name)
                End If

                ' The separator goes after every node except the one whose handle was passed, so
                ' the link has no trailing "@kb@". A node with no tag adds nothing and no
                ' separator.
                If Not robjNode.Handle.Equals(ptrEndNode) Then
                    sAcro &= "@kb@"
                End If
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETCOMPLETEACRO, "CKB_Fav::GetCompleteAcro", MsgBoxStyle.Information)
            sAcro = Nothing
        End Try

        Return sAcro
    End Function

    '*
    'This function will give the data of the given book name, with the
    ' help of KBTOCDOM. KB TOCDOM holds the information of Book nodes and
    ' the heading structures of the all books.
    '
    '@param   sBookName  : A Book name 
    '@param   sTag       : The tag to read
    '@param   sAttribute : The attribute to read, if any
    '@return  String	: the data
    '*
    Private Function GetBookData(ByVal sBookName As String, ByVal sTag As String, Optional ByVal sAttribute As String = Nothing) As String
        Try
            If mobjKBTOCDOM Is Nothing Then
                Exit Function
            End If

            GetBookData = Nothing

            Dim objAttribute As System.Xml.XmlAttribute
            Dim objNode As System.Xml.XmlNode
            ' The name is escaped because it sits inside a single-quoted XPath literal. A book
            ' that is not found gives Nothing.
            Dim sQuery As String = "/KB_Master/KB_Books/Book [Book_Name='" & GNReplaceSpecialCharacters(sBookName) & "']/" & sTag

            objNode = mobjKBTOCDOM.SelectSingleNode(sQuery)
            If Not objNode Is Nothing Then
                If sAttribute = vbNullString Then
                    GetBookData = objNode.InnerText
                Else
                    objAttribute = objNode.Attributes.GetNamedItem(sAttribute)
                    If Not objAttribute Is Nothing Then
                        GetBookData = objAttribute.InnerText
                    End If
                End If
            End If
        Catch objExp As Exception
            GetBookData = Nothing
            GNShowErrorMessage(gERR_GETBOOKDATA, "CKB_Fav::GetBookData", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    '@param   sBookName  : A Book name 
    '@return  String	: A Book acro
    '*
    Private Function GetBookAcro(ByVal sBookName As String) As String
        Try
            GetBookAcro = GetBookData(sBookName, msTAG_BOOK_ACRO, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETBOOKACRO, "CKB_Fav::GetBookAcro", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    '@param   sBookName  : A Book name 
    '@return  String	: A Book file
    '*
    Private Function GetBookFile(ByVal sBookName As String) As String
        Try
            GetBookFile = GetBookData(sBookName, msTAG_BOOK_FILE, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETBOOKFILE, "CKB_Fav::GetBookFile", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    '@param   sBookName  : A Book name 
    '@return  String	: A Book type
    '*
    Private Function GetBookFileType(ByVal sBookName As String) As String
        Try
            GetBookFileType = GetBookData(sBookName, msTAG_BOOK_FILE, msTAG_BOOK_ATT_TYPE)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETBOOKFILETYPE, "CKB_Fav::GetBookFileType", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function reads the data of the book from the book XML file
    '
    '@param   sBookXML   : The book XML file 
    '@param   sTag       : The tag to read
    '@param   sAttribute : The attribute to read, if any
    '@return  String	: the data
    '*
    Private Function GetBookDataFromBookXML(ByVal sBookXML As String, ByVal sTag As String, Optional ByVal sAttribute As String = Nothing) As String
        Try
            If mobjKBBookDOM Is Nothing Then
                GetBookDataFromBookXML = Nothing
                Exit Function
            End If

            Dim objAttribute As System.Xml.XmlAttribute
            Dim objNode As System.Xml.XmlNode
            Dim sBookPath As String = GetFavBookPath(sBookXML)

            Try
                ' The book file is read into the shared book DOM, replacing its contents. A read
                ' error returns Nothing without a message.
                mobjKBBookDOM.Load(sBookPath)

                ' Book data in the book file is under /Book_Master/Book, not under the TOC's
                ' KB_Books.
                Dim sQuery As String = "/Book_Master/Book/" & sTag
                objNode = mobjKBBookDOM.SelectSingleNode(sQuery)
                If Not objNode Is Nothing Then
                    If sAttribute = vbNullString Then
                        GetBookDataFromBookXML = objNode.InnerText
                        Exit Function
                    End If

                    objAttribute = objNode.Attributes.GetNamedItem(sAttribute)
                    If Not objAttribute Is Nothing Then
                        GetBookDataFromBookXML = objAttribute.InnerText
                        Exit Function
                    End If
                End If
            Catch objLoadExp As Exception
                GetBookDataFromBookXML = Nothing
                Exit Function
            End Try
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETBOOKDATAFROMBOOKXML, "CKB_Fav::GetBookDataFromBookXML", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    '@param   sBookXML  : The book XML file 
    '@return  String	: the book file
    '*
    Private Function GetFileFromBookXML(ByVal sBookXML As String) As String
        Try
            GetFileFromBookXML = GetBookDataFromBookXML(sBookXML, msTAG_BOOK_FILE, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETFILEFROMBOOKXML, "CKB_Fav::GetFileFromBookXML", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    '@param   sBookXML  : The book XML file 
    '@return  String	: the book file type
    '*
    Private Function GetFileTypeFromBookXML(ByVal sBookXML As String) As String
        Try
            GetFileTypeFromBookXML = GetBookDataFromBookXML(sBookXML, msTAG_BOOK_FILE, msTAG_BOOK_ATT_TYPE)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETFILETYPEFROMBOOKXML, "CKB_Fav::GetFileTypeFromBookXML", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function Swaps the given nodes. This swapping doesn't refer the KB TOC XML. 
    'It only depends on the given tree node list, and index
    '
    '@param   robjSrcNode
    '@param   robjDstNode
    '*
    Private Sub SwapChilds(ByVal robjSrcNode As TreeNode, ByVal robjDstNode As TreeNode)
        ' Swaps two sibling nodes by inserting a clone of each at the other's index and removing
        ' the original. The TOC XML is not touched, so callers change the repository first and
        ' call this only if that succeeds. After the swap, the source clone is selected.
        Dim lngSrcIndex As Integer
        Dim lngDstIndex As Integer
        Dim objDstClone As Object
        Dim objSrcClone As Object

        Try
            lngSrcIndex = robjSrcNode.Index
            lngDstIndex = robjDstNode.Index

            objSrcClone = robjSrcNode.Clone()
            objDstClone = robjDstNode.Clone()

            ' The branch is picked by the depth of the selected node, and the parent chain is
            ' walked again on every line. The selection must stay on the node being moved until
            ' the swap is done.
            If "H3".Equals(GetNodeLevel()) Then
                ' Each Insert is followed by a RemoveAt one place further on, which removes the
                ' original that the insert pushed down. Example moving down, source at 2 and
                ' destination at 3: the destination clone goes in at 2 and the source, now at 3,
                ' is removed. The source clone then goes in at 3 and the destination, now at 4, is
                ' removed. Every Insert/RemoveAt pair keeps the sibling count the same, so both
                ' stored indexes stay valid.
                If lngSrcIndex < lngDstIndex Then
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                Else
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                End If
            ElseIf "H2".Equals(GetNodeLevel()) Then
                If lngSrcIndex < lngDstIndex Then
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                Else
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                End If
            ElseIf "H1".Equals(GetNodeLevel()) Then
                If lngSrcIndex < lngDstIndex Then
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                Else
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngDstIndex, objSrcClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngDstIndex + 1)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Insert(lngSrcIndex, objDstClone)
                    tvfav.Nodes(tvfav.SelectedNode.Parent.Index).Nodes.RemoveAt(lngSrcIndex + 1)
                End If
            Else
                ' Book nodes sit at the root, where GetNodeLevel returns Nothing, so they are
                ' swapped directly in tvfav.Nodes.
                tvfav.Nodes.Insert(lngSrcIndex, objDstClone)
                tvfav.Nodes.RemoveAt(lngSrcIndex + 1)
                tvfav.Nodes.Insert(lngDstIndex, objSrcClone)
                tvfav.Nodes.RemoveAt(lngDstIndex + 1)
            End If

            ' The old node objects are no longer in the tree, so the clone is what must be
            ' selected and shown with its icon.
            tvfav.SelectedNode = objSrcClone
            AssignImageToNode(tvfav.SelectedNode)
            UpdateUI()
        Catch objExp As Exception
            GNShowErrorMessage(gERR_UPDATING_NODE_DATA, "CKB_Fav::SwapChilds", MsgBoxStyle.Exclamation)
        Finally
            Redraw(True)
        End Try
    End Sub

    '*
    'This function checks the given name is an unique name among the 
    'given node and its siblings.
    '
    '@param   sNewName
    '@param   robjNode
    '*
    Private Function IsUnique(ByVal sNewName As String, ByRef robjNode As TreeNode) As Boolean
        ' Checks the given node and every sibling before and after it. A Nothing node counts as
        ' unique.
        Try
            IsUnique = True

            Dim objNextNode As TreeNode
            Dim objPrevNode As TreeNode = robjNode
            objNextNode = robjNode

            If Not objPrevNode Is Nothing Then
                Do
                    If sNewName.Equals(objPrevNode.Text) Then
                        IsUnique = False
                        Exit Function
                    End If
                    If objPrevNode.PrevNode Is Nothing Then
                        Exit Do
                    End If
                    objPrevNode = objPrevNode.PrevNode
                Loop
            End If

            If Not objNextNode Is Nothing Then
                Do
                    If sNewName.Equals(objNextNode.Text) Then
                        IsUnique = False
                        Exit Function
                    End If
                    If objNextNode.NextNode Is Nothing Then
                        Exit Do
                    End If
                    objNextNode = objNextNode.NextNode
                Loop
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ISUNIQUE, "CKB_Fav::IsUnique", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'This function promotes the level of the object held by the given node.
    'If the tag property is a H1 type heading, the book object is 
    ' created and assigned to the Tag property.
    '
    '@param   robjNode
    '*
    Private Sub PromoteObjLevel(ByRef robjNode As TreeNode)
        ' Moves a tag up one level: H3 to H2, H2 to H1, and H1 to a new CBook. Book tags are left
        ' as they are. The CBook's data is read from the loaded TOC by name, so the TOC must be
        ' current.
        Dim objBook As CBook
        Dim objTag As Object

        Try
            If robjNode Is Nothing Then
                Exit Sub
            End If

            objTag = robjNode.Tag
            If Not objTag Is Nothing Then
                If TypeOf objTag Is CHeadings Then
                    If objTag.Level = "H3" Then
                        objTag.Level = "H2"
                    ElseIf objTag.Level = "H2" Then
                        objTag.Level = "H1"
                    ElseIf objTag.Level = "H1" Then
                        objBook = New CBook
                        With objBook
                            .Name = objTag.Name
                            .Acro = GetBookAcro(.Name)
                            .File = GetBookFile(.Name)
                            .FileType = GetBookFileType(.Name)
                        End With
                        robjNode.Tag = objBook
                    End If
                End If

                AssignImageToNode(robjNode)
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_PROMOTING_NODE, "CKB_Fav::PromoteObjLevel", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'This function will promote the given first child, its siblings and all their children.
    '
    '@param   robjNode
    '*
    Private Sub PromoteNodeLevels(ByRef robjNode As TreeNode)
        Dim lngIndex As Integer
        Dim objNode As TreeNode

        Try
            If robjNode Is Nothing Then
                Exit Sub
            End If

            lngIndex = robjNode.Index
            Do
                objNode = robjNode.Parent.Nodes(lngIndex)
                PromoteObjLevel(objNode)

                If objNode.GetNodeCount(False) > 0 Then
                    PromoteNodeLevels(objNode.FirstNode)
                End If

                If lngIndex = robjNode.Parent.LastNode.Index Then
                    Exit Do
                End If
                lngIndex = objNode.NextNode.Index
            Loop
        Catch objExp As Exception
            GNShowErrorMessage(gERR_PROMOTING_NODE, "CKB_Fav::PromoteNodeLevels", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'This function promotes the selected tree node one level up.
    'The node is moved after the last sibling of its parent.
    '*
    Private Sub PromoteNode()
        Dim objTag As Object
        Dim objParentNode As TreeNode
        Dim objClone As TreeNode

        Try
            ' The parent is kept before the node is moved so its book data can be refreshed at the
            ' end.
            objParentNode = tvfav.SelectedNode.Parent
            objClone = tvfav.SelectedNode.Clone()

            If "H3".Equals(GetNodeLevel()) Then
                ' Promotion puts the node just after its former parent's last sibling, one level
                ' up. The clone is inserted before the original is removed, because the insert
                ' position is found through the selected node's parent chain.
                tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes.Insert(GetLastSiblingIndex(tvfav.SelectedNode.Parent) + 1, objClone)
            ElseIf "H2".Equals(GetNodeLevel()) Then
                tvfav.Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes.Insert(GetLastSiblingIndex(tvfav.SelectedNode.Parent) + 1, objClone)
            ElseIf "H1".Equals(GetNodeLevel()) Then
                tvfav.Nodes.Insert(GetLastSiblingIndex(tvfav.SelectedNode.Parent) + 1, objClone)
            End If

            tvfav.SelectedNode.Remove()
            tvfav.SelectedNode = objClone
            AssignImageToNode(tvfav.SelectedNode)

            ' The TOC is reread before PromoteObjLevel. An H1 that becomes a book takes its acro,
            ' file and type from the TOC by name, so the TOC must already hold the promoted entry.
            ReloadTOCXML()

            PromoteObjLevel(tvfav.SelectedNode)
            With tvfav.SelectedNode
                PromoteNodeLevels(.FirstNode)
                AssignImageToNode(tvfav.SelectedNode)
            End With

            'Refresh the book information of the parent
            objTag = objParentNode.Tag
            If Not objTag Is Nothing Then
                If TypeOf objTag Is CBook Then
                    With objTag
                        .File = GetBookFile(.Name)
                        .Acro = GetBookAcro(.Name)
                        .FileType = GetBookFileType(.Name)
                    End With
                End If
                objTag = Nothing
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_PROMOTING_NODE, "CKB_Fav::PromoteNode", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'This function demotes the selected tree node under its previous sibling.
    'Actual files doesn't reload. But the changes happend in the xml
    ' will be used. 
    '*
    Private Sub DemoteNode()
        Dim lngCount As Integer
        Dim lngImageIndex As Integer
        Dim lngLoop As Integer
        Dim lngIndex As Integer
        Dim objTag As Object
        Dim objPrevNode As TreeNode
        Dim objNode As TreeNode
        Dim sText As String

        Try
            ' Redraw(False) starts a BeginUpdate, which the Finally block pairs with EndUpdate.
            Redraw(False)

            ' The repository has already moved the node in the files, so the TOC must be reread
            ' before any book data is looked up below.
            If Not ReloadTOCXML() Then
                Exit Sub
            End If

            ' mbSwapping stops tvFav_AfterExpand from loading children while they are cleared and
            ' reloaded here.
            mbSwapping = True

            With tvfav.SelectedNode
                sText = .Text
                objPrevNode = .PrevNode
                ' The demoted node is dropped from the tree rather than moved. It comes back when
                ' its new parent's children are reloaded from the book file.
                tvfav.SelectedNode.Remove()
            End With

            objTag = objPrevNode.Tag
            If Not objTag Is Nothing AndAlso TypeOf objTag Is CBook Then
                With objTag
                    .File = GetBookFile(.Name)
                    .FileType = GetBookFileType(.Name)
                End With
            End If

            ' If the previous sibling already shows children, they are all removed and read again
            ' from the file, so the list includes the demoted node.
            If objPrevNode.IsExpanded Or Not objPrevNode.FirstNode Is Nothing Then
                lngCount = objPrevNode.GetNodeCount(False)
                For lngLoop = 1 To lngCount
                    objPrevNode.FirstNode.Remove()
                Next
                LoadChildNodes(objPrevNode)
            Else
                ' mbSwapping is cleared for a moment so that Expand runs the normal lazy load
                ' through tvFav_AfterExpand. It is then set again for the rest of the method.
                mbSwapping = False
                If objPrevNode.GetNodeCount(False) = 0 Then
                    LoadChildNodes(objPrevNode)
                Else
                    objPrevNode.Expand()
                End If
                mbSwapping = True
            End If

            'Select the demoted node
            If Not objPrevNode.FirstNode Is Nothing Then
                With objPrevNode.FirstNode
                    lngIndex = .Index
                    Do
                        objNode = objPrevNode.Nodes(lngIndex)
                        If StrComp(objNode.Text, sText) = 0 Then
                            tvfav.SelectedNode = objNode
                            Exit Do
                        End If
                        If lngIndex = objPrevNode.LastNode.Index Then
                            Exit Do
                        End If
                        If objNode.NextNode Is Nothing Then
                            Exit Do
                        End If
                        lngIndex = objNode.NextNode.Index
                    Loop
                End With
            End If

            lngImageIndex = GetImageIndex(tvfav.SelectedNode)
            With tvfav.SelectedNode
                If Not (lngImageIndex = -1) And Not (tvfav.ImageList Is Nothing) Then
                    .ImageIndex = lngImageIndex
                End If
            End With
        Catch objExp As Exception
            GNShowErrorMessage(gERR_DEMOTING_NODE, "CKB_Fav::DemoteNode", MsgBoxStyle.Exclamation)
        Finally
            ' The flag is reset and redraw turned back on even on failure. Otherwise later
            ' expansions would never load children and the tree would stay frozen.
            mbSwapping = False
            Redraw(True)
        End Try
    End Sub

    '*
    'This function just reading the info from the registry. and
    ' applying to the ocx. It will read like following
    'ShowIcons
    '*
    Private Sub ReadAllFromRegistry()
        Dim objValue As Object

        Try
            ' If the registry value cannot be read, icons are shown.
            mbShowIcons = IIf(GNbReadRegistry("ShowIcons", objValue), objValue, True)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_READ_REGISTRY, "CKB_Fav ReadAllFromRegistry", MsgBoxStyle.Information)
        End Try
    End Sub
#End Region

#Region "Public Methods - Handle Events"

    '*
    ' This method moves the selected node up among its siblings.
    '	1.	check the selected node's acro. 	
    '	2.	Call Move UP of the API	
    '	3.	on success - Swap the nodes
    '*
    Private Sub cmdMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        Dim objNodes As KB_Utilities.CFavOCXNodes
        Dim sAcro As String

        Try
            If Not tvfav.SelectedNode Is Nothing Then
                With tvfav
                    sAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                End With

                If sAcro <> vbNullString Then
                    objNodes = New KB_Utilities.CFavOCXNodes
                    ' The tree swap runs only after the repository has moved the node, which keeps
                    ' the tree order and the file order the same.
                    If objNodes.moveUPKBNode(sAcro) Then
                        ' gbNavigatePage is off during the swap so the selection changes inside
                        ' SwapChilds do not open a page.
                        gbNavigatePage = False
                        With tvfav
                            SwapChilds(.SelectedNode, .SelectedNode.PrevNode)
                        End With
                        gbNavigatePage = True
                    End If
                End If
            End If

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_MOVING_UP, "CKB_Fav::MoveUP", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    ' This method moves the selected node down among its siblings.
    '	1.	check the selected node's acro. 	
    '	2.	Call Move Down of the API	
    '	3.	on success - Swap the nodes
    '*
    Private Sub cmdMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        Dim objNodes As KB_Utilities.CFavOCXNodes
        Dim sAcro As String

        Try
            If Not tvfav.SelectedNode Is Nothing Then
                With tvfav
                    sAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                End With

                If sAcro <> vbNullString Then
                    objNodes = New KB_Utilities.CFavOCXNodes
                    If objNodes.moveDownKBNode(sAcro) Then
                        gbNavigatePage = False
                        With tvfav
                            SwapChilds(.SelectedNode, .SelectedNode.NextNode)
                        End With
                        gbNavigatePage = True
                    End If
                End If
            End If

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_MOVING_DOWN, "CKB_Fav::MoveDown", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'This function promotes the selected node one level up.
    '
    '@param   Object	
    '@param   EventArgs	
    '@return  Nothing.	
    '*
    Private Sub cmdPromote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPromote.Click
        Dim bUnique As Boolean
        Dim objPromote As KB_Utilities.CFavOCXPromoteNode
        Dim objSearchWords As KB_Utilities.cFavSearchWords
        Dim sOldAcro As String
        Dim sNewAcro As String

        Try
            If Not tvfav.SelectedNode Is Nothing Then
                With tvfav
                    sOldAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                End With

                If sOldAcro <> vbNullString Then
                    bUnique = True

                    With tvfav.SelectedNode
                        If Not .Parent Is Nothing Then
                            ' Passing the parent checks the name against the parent and its
                            ' siblings, which become the node's siblings after promotion. Two
                            ' siblings with the same text would give the same acro.
                            bUnique = IsUnique(.Text, .Parent)
                        Else
                            Exit Sub
                        End If
                    End With

                    If Not bUnique Then
                        Err.Description = GNGetResString(gERR_DOCUMENT_NAME_EXIST)
                        Err.Number = vbObjectError + gERR_DOCUMENT_NAME_EXIST_ISUNIQUE
                        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                        mbSwapping = False
                        Exit Sub
                    End If

                    objPromote = New KB_Utilities.CFavOCXPromoteNode
                    ' The repository is changed first. The tree is changed only if that succeeds,
                    ' so the tree never shows a move the files do not hold.
                    If objPromote.PromoteKBNode(sOldAcro) Then
                        PromoteNode()
                        UpdateUI()

                        With tvfav
                            sNewAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                        End With

                        objSearchWords = New KB_Utilities.cFavSearchWords
                        ' Search words are stored under the full acro, so they are moved from the
                        ' old path to the new one.
                        objSearchWords.UpdateTitles(sOldAcro, sNewAcro, Nothing, Nothing)
                    End If
                End If
            End If

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_PROMOTING_NODE, "CKB_Fav::PromoteNodeClick", MsgBoxStyle.Exclamation)
            mbSwapping = False
        End Try
    End Sub

    '*
    'This function demotes the selected node's level one step down. 
    '
    '@param   Object	
    '@param   EventArgs	
    '@return  Nothing.	
    '*
    Private Sub cmdDemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDemote.Click
        Dim objDemote As KB_Utilities.CFavOCXDemoteNode
        Dim objSearchWords As KB_Utilities.cFavSearchWords
        Dim sOldAcro As String
        Dim sNewAcro As String

        Try
            If Not tvfav.SelectedNode Is Nothing Then
                With tvfav
                    sOldAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                End With

                If sOldAcro <> vbNullString Then
                    objDemote = New KB_Utilities.CFavOCXDemoteNode
                    If objDemote.DemoteKBNode(sOldAcro) Then
                        DemoteNode()
                        UpdateUI()

                        sNewAcro = GetCompleteAcro(tvfav.SelectedNode, tvfav.SelectedNode.Handle)

                        objSearchWords = New KB_Utilities.cFavSearchWords
                        objSearchWords.UpdateTitles(sOldAcro, sNewAcro, Nothing, Nothing)
                    End If
                End If
            End If

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_DEMOTING_NODE, "CKB_Fav::DemoteNodeClick", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Copy Reference Link popup. Calls the copy reference link click.
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Public Sub mnuCopyReferenceLink_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopyReferenceLink.Popup
        Try
            mnuCopyReferenceLink_Click(eventSender, eventArgs)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_MNUCOPYREFERENCELINK_POPUP, "CKB_Fav::mnuCopyReferenceLink_Popup", MsgBoxStyle.Information)
        End Try
    End Sub

    '*
    'Copy Reference Link. Method copies the reference of a favorite to the clipboard. 
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Public Sub mnuCopyReferenceLink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopyReferenceLink.Click
        Dim objData As New System.Windows.Forms.DataObject
        Dim sAcro As String

        Try
            sAcro = GetCompleteAcro(tvfav.SelectedNode, tvfav.SelectedNode.Handle)

            ' An empty link means nothing can be copied, so message 3021 is shown instead.
            If Len(sAcro) > 0 Then
                objData.SetData(DataFormats.Text, sAcro)
                Clipboard.SetDataObject(objData)
            Else
                Err.Clear()
                GNShowErrorMessage(gERR_IDENTIFY_SEL_NODE, "CKB_Fav::CopyReferenceLink", MsgBoxStyle.Exclamation)
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_COPY_TO_CLIPBOARD, "CKB_Fav::CopyReferenceLink", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Help popup. Calls the help click.
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Public Sub mnuHelp_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            MnuHelp_Click1(eventSender, eventArgs)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_MNUHELP_POPUP, "CKB_Fav::mnuHelp_Popup", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'This function adds the newly created document node to the tree.
    '
    '@param   lngAddTo : 3 - at book level, 2 - as sibling, 1 - as child of the selected node
    '@param   sDocName : the document name
    '*
    Private Sub AddFavoriteNode(ByVal lngAddTo As Integer, ByVal sDocName As String)
        ' lngAddTo uses the dialog's values: 3 adds a book, 2 adds a sibling of the selected node
        ' and 1 adds a child. A sibling of a root node is a book. The new node gets its tag from
        ' the last entry the repository wrote.
        Dim objTag As Object
        Dim objLoadingNode As TreeNode
        Dim objNewNode As TreeNode
        Dim sLevel As String

        Try
            With tvfav
                If lngAddTo = glngROOT_FAV Then
                    objTag = GetNewBookAdded(sDocName)
                    If Not objTag Is Nothing Then
                        objNewNode = .Nodes.Add(sDocName)
                    End If
                ElseIf lngAddTo = glngSAME_LEVEL Then
                    If Not .SelectedNode.Parent Is Nothing Then
                        objTag = GetNewHeadingAdded(sDocName, .SelectedNode.Parent)
                        If Not objTag Is Nothing Then
                            sLevel = GetNodeLevel()
                            If sLevel = "H1" Then
                                objNewNode = .Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Add(sDocName)
                            ElseIf sLevel = "H2" Then
                                objNewNode = .Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Add(sDocName)
                            ElseIf sLevel = "H3" Then
                                objNewNode = .Nodes(tvfav.SelectedNode.Parent.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Parent.Index).Nodes(tvfav.SelectedNode.Parent.Index).Nodes.Add(sDocName)
                            End If
                        End If
                    Else
                        objTag = GetNewBookAdded(sDocName)
                        If Not objTag Is Nothing Then
                            objNewNode = .Nodes.Add(sDocName)
                        End If
                    End If
                ElseIf lngAddTo = glngWITHIN_CUR_SEL Then
                    objTag = .SelectedNode.Tag
                    If Not objTag Is Nothing AndAlso TypeOf objTag Is CBook Then
                        With objTag
                            .FileType = GetBookFileType(.Name)
                            .File = GetBookFile(.Name)
                        End With
                    End If

                    If .SelectedNode.IsExpanded Then
                        objTag = GetNewHeadingAdded(sDocName, .SelectedNode)
                        If Not objTag Is Nothing Then
                            objNewNode = .SelectedNode.Nodes.Add(sDocName)
                        End If
                    ' A collapsed node with no children only gets a loading placeholder. The new
                    ' child is then read from the book file the next time the node is expanded.
                    ElseIf .SelectedNode.GetNodeCount(False) = 0 Then
                        objLoadingNode = .SelectedNode.Nodes.Add("Loading")
                        If Not objLoadingNode Is Nothing Then
                            objLoadingNode.Tag = msLOADING_NODE_TAG
                        End If
                    Else
                        objTag = GetNewHeadingAdded(sDocName, .SelectedNode)
                        If Not objTag Is Nothing Then
                            objNewNode = .SelectedNode.Nodes.Add(sDocName)
                        End If
                    End If
                End If
            End With

            ' The node is tagged, given an icon and selected only when both the node and its data
            ' were found.
            If Not objNewNode Is Nothing And Not objTag Is Nothing Then
                objNewNode.Tag = objTag
                AssignImageToNode(objNewNode)
                tvfav.SelectedNode = objNewNode
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ADD_NODE, "CKB_Fav::AddFavoriteNode", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Add Button. Initiaites the process of adding a node to the favorite tree. 	
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim lngAddTo As Integer
        Dim lngPos As Integer
        Dim lngIndex As Integer
        Dim objRepository As KB_Utilities.CFavOCXRepository
        Dim objTag As Object
        Dim objSearchWords As KB_Utilities.cFavSearchWords
        Dim objNodes As TreeNodeCollection
        Dim sAcro As String
        Dim sLevel As String

        Try
            Dim sDocName As String
            Dim sDocNameReplaced As String

            mobjFrmAddNode = New frmAddNode

            With mobjFrmAddNode
                lngIndex = 0
                If Not tvfav.SelectedNode Is Nothing Then
                    objTag = tvfav.SelectedNode.Tag
                    If Not objTag Is Nothing Then
                        If TypeOf objTag Is CBook Then
                            sLevel = "Book"
                        Else
                            sLevel = objTag.Level
                        End If
                    End If
                    lngIndex = tvfav.SelectedNode.Index
                ElseIf tvfav.Nodes.Count > 0 Then
                    lngIndex = 0
                End If
            End With

            With mobjFrmAddNode
                ' Heading levels list their parent's children in the dialog, while books and an
                ' empty selection list the root nodes.
                If sLevel = "H1" Or sLevel = "H2" Or sLevel = "H3" Then
                    objNodes = tvfav.SelectedNode.Parent.Nodes
                Else
                    objNodes = tvfav.Nodes
                End If

                If .ShowAddDialog(sLevel, lngIndex, objNodes) Then
                    objRepository = New KB_Utilities.CFavOCXRepository

                    lngAddTo = .GetAddDocumentTo()
                    If lngAddTo <> glngROOT_FAV Then
                        With tvfav
                            sAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                        End With
                    Else
                        ' A single space is the acro passed to the repository for an add at book
                        ' level.
                        sAcro = " "
                    End If

                    sDocName = .GetDocumentName()
                    sDocNameReplaced = GNReplaceSpecialCharacters(sDocName)

                    ' The TOC is reread only after the repository add succeeds, and
                    ' AddFavoriteNode needs that fresh TOC to find the new entry.
                    If objRepository.AddBookFileToFav(sAcro, .GetDocumentPath(), sDocNameReplaced, lngAddTo) AndAlso ReloadTOCXML() Then
                        AddFavoriteNode(lngAddTo, sDocName)

                        'Build the acro of the new node
                        If sAcro <> " " Then
                            ' For a child, the new name is added to the selected node's acro. For
                            ' a sibling, the last segment is replaced. Example: selected
                            ' "ABC@kb@Intro" with the sibling "Setup" added gives "ABC@kb@Setup".
                            If lngAddTo = glngWITHIN_CUR_SEL Then
                                sAcro = sAcro & "@kb@" & sDocName
                            Else
                                lngPos = InStrRev(sAcro, "@kb@")
                                If lngPos <> 0 Then
                                    sAcro = Mid(sAcro, 1, lngPos - 1)
                                    sAcro = sAcro & "@kb@" & sDocName
                                Else
                                    sAcro = GetBookData(sDocName, msTAG_BOOK_ACRO, Nothing)
                                End If
                            End If
                        Else
                            sAcro = GetBookData(sDocName, msTAG_BOOK_ACRO, Nothing)
                        End If

                        objSearchWords = New KB_Utilities.cFavSearchWords
                        objSearchWords.AddTitle(.GetDocumentPath(), sDocName, sAcro)
                        .Addsearchwords()
                    End If
                End If
            End With

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ADD_NODE, "CKB_Fav::AddClick", MsgBoxStyle.Exclamation)
        Finally
            ' The dialog is closed only if it is still loaded, even when adding failed.
            If Not mobjFrmAddNode Is Nothing AndAlso mobjFrmAddNode.Loaded() Then
                mobjFrmAddNode.Close()
            End If
        End Try
    End Sub

    '*
    'Initiates the process of renaming a node in the favorite tree.
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Private Sub cmdRename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRename.Click
        Dim objTag As Object
        Dim objRepository As KB_Utilities.CFavOCXRepository
        Dim objSearchWords As KB_Utilities.cFavSearchWords
        Dim sOldAcro As String
        Dim sNewAcro As String
        Dim sNewName As String
        Dim sNewNameReplaced As String

        Try
            If tvfav.SelectedNode Is Nothing Then
                Exit Sub
            End If

            sNewName = tvfav.SelectedNode.Text
            sNewName = InputBox(GNGetResString(gIDS_NEW_NAME), GNGetResString(gIDS_RENAME_NODE), sNewName)

            ' A blank or unchanged name, or one that IsValidDocName rejects, ends the rename with
            ' nothing changed.
            If Trim(sNewName) = vbNullString Then
                Exit Sub
            End If

            If sNewName = tvfav.SelectedNode.Text Then
                Exit Sub
            End If

            If Not IsValidDocName(sNewName) Then
                Exit Sub
            End If

            If Not IsUnique(sNewName, tvfav.SelectedNode) Then
                Err.Description = GNGetResString(gERR_DOCUMENT_NAME_EXIST)
                Err.Number = vbObjectError + gERR_DOCUMENT_NAME_EXIST
                ' Raising here sends control to the handler below, which shows message 3019.
                Err.Raise(Err.Number)
            End If

            With tvfav
                sOldAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
            End With

            If sOldAcro <> vbNullString Then
                objRepository = New KB_Utilities.CFavOCXRepository
                sNewNameReplaced = GNReplaceSpecialCharacters(sNewName)

                ' The tree and the tag are renamed only after the repository renames the node and
                ' the TOC is reloaded. The tag keeps the plain name and the repository gets the
                ' escaped one.
                If objRepository.RenameNode(sOldAcro, sNewNameReplaced) AndAlso ReloadTOCXML() Then
                    objTag = tvfav.SelectedNode.Tag
                    If Not objTag Is Nothing Then
                        objTag.Name = sNewName
                        tvfav.SelectedNode.Text = sNewName
                    End If
                Else
                    ' Not renamed: the search titles keep the old name.
                    Exit Sub
                End If
            End If

            objSearchWords = New KB_Utilities.cFavSearchWords
            With tvfav
                sNewAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
            End With
            objSearchWords.UpdateTitles(sOldAcro, sNewAcro, Nothing, sNewNameReplaced)

            RaiseEvent evtUpdateFavorites(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_RENAME_NODE, "CKB_Fav::RenameClick", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Initiates the process of deleting a node in the favorite tree. 	
    '
    '@param     eventSender As Object
    '@param     eventArgs   As EventArgs
    '@return    Nothing
    '*
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim objTag As Object
        Dim objRepository As KB_Utilities.CFavOCXRepository
        Dim sAcro As String

        Try
            With tvfav
                If Not tvfav.SelectedNode Is Nothing Then
                    ' The confirmation defaults to No, so pressing Enter does not delete.
                    If MsgBox(GNGetResString(gIDS_DEL_CUR_NODE), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                        sAcro = GetCompleteAcro(.SelectedNode, .SelectedNode.Handle)
                    End If
                Else
                    sAcro = Nothing
                End If
            End With

            If sAcro <> vbNullString Then
                objRepository = New KB_Utilities.CFavOCXRepository
                If objRepository.DeleteNode(sAcro) Then
                    With tvfav
                        .SelectedNode.Remove()
                    End With

                    ' After the node is removed the tree selects another node. The buttons and
                    ' that node's book data are refreshed before it is opened.
                    UpdateUI()

                    If ReloadTOCXML() AndAlso Not tvfav.SelectedNode Is Nothing Then
                        objTag = tvfav.SelectedNode.Tag
                        If Not objTag Is Nothing AndAlso TypeOf objTag Is CBook Then
                            With objTag
                                .FileType = GetBookFileType(.Name)
                                .File = GetBookFile(.Name)
                            End With
                        End If
                    End If

                    If Not tvfav.SelectedNode Is Nothing Then
                        tvfav_AfterSelect(tvfav, New System.Windows.Forms.TreeViewEventArgs(tvfav.SelectedNode))
                    Else
                        ' With nothing left to select, the help page is shown in place of an empty
                        ' view.
                        MnuHelp_Click1(MnuHelp, New System.EventArgs)
                    End If
                End If
            End If

            ' These events are raised even when nothing was deleted.
            RaiseEvent evtUpdateFavorites(Me, Nothing)
            RaiseEvent evtDeletedFavNode(Me, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_DELETE_NODE, "CKB_Fav::DeleteClick", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Shows the right click menu of the treeview
    '@param     eventSender As Object
    '@param     eventArgs   As MouseEventArgs
    '@return    Nothing
    '*
    Private Sub tvFav_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Try
            If eventArgs.Button = 2 Then
                mnuCopyReferenceLink.Enabled = True
                MnuHelp.Enabled = True
                mnuRightClick.Show(Me, New Point(eventArgs.X, eventArgs.Y))
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_TVFAV_MOUSEDOWNEVENT, "CKB_Fav::tvFav_MouseDownEvent", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'TreeView's AfterExand event handling function,
    'It loads the child nodes of the expanded node and removes its loading node
    '*
    Private Sub tvFav_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvfav.AfterExpand
        Try
            ' While DemoteNode rebuilds children, expansion must not trigger a second load, which
            ' would add every heading twice.
            If mbSwapping Then
                Exit Sub
            End If

            ' A first child tagged msLOADING_NODE_TAG means the children have not been read yet.
            ' Real children are added after the placeholder, so FirstNode is still the placeholder
            ' when it is removed. Reversing these two steps would remove a real child instead.
            If Not e.Node Is Nothing AndAlso Not e.Node.FirstNode Is Nothing AndAlso e.Node.FirstNode.Tag.ToString = msLOADING_NODE_TAG Then
                LoadChildNodes(e.Node)
                e.Node.FirstNode.Remove()
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_EXPAND_NODE, "CKB_Fav::Expand", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Change the color 	
    '
    '@param	lngColor is the color to be applied to the usercontrol
    '@return	Nothing
    '*
    Public Sub ChangeColor(ByVal lngColor As Integer)
        Try
            ' The value is an OLE color (0x00BBGGRR). Example: &HFF gives red.
            MyBase.BackColor = ColorTranslator.FromOle(lngColor)
            frmOrg.BackColor = ColorTranslator.FromOle(lngColor)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_CHANGING_COLOR, "CKB_Fav::ChangeColor", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Change the font 	
    '
    '@param	lngSize Default to be given as font size
    '@param	sFontName Default to be given as font name
    '@param	blnBold Default to be given as font style
    '@param	blnItalic Default to be given as font style
    '
    '@return	Nothing
    '*
    Public Sub ChangeFont(ByVal lngSize As Integer, ByVal sFontName As String, ByVal blnBold As Boolean, ByVal blnItalic As Boolean)
        Try
            With Me
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With cmdAdd
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With cmdDelete
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With cmdRename
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With frmOrg
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With lblfavorites
                .Font = VB6.FontChangeName(.Font, sFontName)
                .Font = VB6.FontChangeSize(.Font, lngSize)
                .Font = VB6.FontChangeBold(.Font, blnBold)
                .Font = VB6.FontChangeItalic(.Font, blnItalic)
            End With

            With tvfav
                ' The tree takes the control's font once all the changes have been applied to it.
                .Font = MyBase.Font
            End With
        Catch objExp As Exception
            GNShowErrorMessage(gERR_CHANGING_FONT, "CKB_Fav::ChangeFont", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '*
    'Handles resize event. 	
    '
    '@param     eventSender As Object
    '@param     eventArgs   As System.EventArgs
    '@return    Nothing
    '*
    Private Sub CKB_Fav_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Static bInitialized As Boolean
        Dim lngTreeHeight As Integer
        Dim lngSpacing As Integer

        Try
            If Not mobjResizeCtl Is Nothing Then
                If Not Me.DesignMode And Not bInitialized Then
                    bInitialized = True
                End If

                ' The tree fills the space between its top and frmOrg. lngSpacing stays 0 here.
                ' Example at 96 DPI: client 816 px = 12240 twips, top 360 and frmOrg 1920 give
                ' 9960 twips = 664 px, and frmOrg moves to 688 px.
                lngTreeHeight = CInt(VB6.PixelsToTwipsY(MyBase.ClientRectangle.Height) - VB6.PixelsToTwipsY(tvfav.Top) - VB6.PixelsToTwipsY(frmOrg.Height) - lngSpacing)
                ' The height is kept at least 1 twip, so a very small control does not get a
                ' negative tree height.
                If lngTreeHeight <= 0 Then
                    lngTreeHeight = 1
                End If

                tvfav.Height = CInt(VB6.TwipsToPixelsY(lngTreeHeight))
                frmOrg.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(tvfav.Top) + VB6.PixelsToTwipsY(tvfav.Height) + lngSpacing))
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_RESIZING, "CKB_Fav::Resize", MsgBoxStyle.Exclamation)
        End Try
    End Sub

#End Region

#Region "Public Properties"

    '*
    'Show/Hide Icon
    '@return    Boolean
    '           True    - Show Icons at the nodes
    '           False   - Hide Icons from the nodes
    '
    'This property shows/hides icons based on the property value. The value is
    'stored in the registry and read each time the control is initialized.
    '*
    Public Property ShowIcons() As Boolean
        Get
            Try
                ShowIcons = mbShowIcons
            Catch objExp As Exception
                GNShowErrorMessage(gERR_GET_SHOW_ICON, "CKB_Fav::ShowIcons", MsgBoxStyle.Exclamation)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                ' The registry is written only when the value changes. The image list is attached
                ' when icons are on and detached when they are turned off.
                If mbShowIcons <> Value Then
                    GNSaveRegistry("ShowIcons", Value)
                    mbShowIcons = Value
                End If

                If mbShowIcons Then
                    tvfav.ImageList = ilsImages
                Else
                    tvfav.ImageList = Nothing
                End If
            Catch objExp As Exception
                GNShowErrorMessage(gERR_SET_SHOW_ICON, "CKB_Fav::ShowIcons", MsgBoxStyle.Exclamation)
            End Try
        End Set
    End Property
#End Region

#Region "Public Function - Common"

    '*
    'This function initializes the Favorites module. Loads the 
    'properties like ShowIcon from the registry if available. 
    'Otherwise uses the default values. Also loads the
    'contents of Favorite Tree and populates the tree. 
    '*
    Public Function InitialLoad() As Boolean
        Dim bContinue As Boolean

        Try
            InitialLoad = False
            bContinue = True

            frmNavigate.Text = objResource.getString("str7561")
            ToolTip1.SetToolTip(cmdAdd, objResource.getString("str7533"))
            ToolTip1.SetToolTip(cmdDelete, objResource.getString("str7534"))
            ToolTip1.SetToolTip(cmdRename, objResource.getString("str7503"))

            Dim objFavorites As New KB_Utilities.CFavorites
            Dim objRepository As New KB_Utilities.CFavOCXRepository

            mobjKBBookDOM = New System.Xml.XmlDocument
            ' The book DOM is made once here with external resolution off, and all later book
            ' reads reuse it.
            mobjKBBookDOM.XmlResolver = Nothing

            'A new user gets the favorites created first
            If objFavorites.Location = vbNullString AndAlso Not objRepository.AddNewUser() Then
                bContinue = False
            End If

            If bContinue Then
                ReadAllFromRegistry()
                LoadKBTOC()
                ShowIcons = mbShowIcons
            End If

            If tvfav.Nodes.Count > 0 Then
                tvfav.SelectedNode = tvfav.Nodes(0)
            End If

            UpdateUI()
        Catch objExp As Exception
            GNShowErrorMessage(gERR_INIT_INTERNAL_MEM, "CKB_Fav::InitialLoad", MsgBoxStyle.Exclamation)
            InitialLoad = False
        End Try
    End Function

    '*
    'Reads the properties from the registry again and applies them
    '*
    Public Sub RefreshProperties()
        ' Reapplies ShowIcons so a registry change takes effect without reloading the tree.
        Try
            ReadAllFromRegistry()
            ShowIcons = mbShowIcons
        Catch objExp As Exception
            GNShowErrorMessage(gERR_APPLY_NEW_SETTINGS, "CKB_Fav::RefreshProperties", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '@param	NIL
    'Returns nothing, this has to be called when user wants
    'to refresh the tree or do some action that changes the registry
    '*

    Public Sub RefreshTree()

        Try
            ' This rebuilds the whole tree from the TOC, and all expanded state is lost.
            Me.LoadKBTOC()
        Catch objExp As Exception
            GNShowErrorMessage(gERR_REFRESH_FAV_TREE, "CKB_Fav::RefreshTree", MsgBoxStyle.Exclamation)
        End Try

    End Sub


    '&

    'This public method adds the newly created book node in Favorite tree
    'at the root level i.e. book level.
    '&
    Public Sub UpdateTree()

        Dim bAdded As Boolean
        Dim objFirstBook As Object
        Dim objBook As Object, objNode As TreeNode


        Try
            'Load the latest KB_TOC.XML document into the DOM
            If Not ReloadTOCXML() Then
                Exit Sub
            End If


            'Set the added flag to true, this will be reset in the
            'loop of root node check.
            bAdded = True


            'Create a book object for the newly added node in the favorite xml
            objBook = GetNewBookAdded(vbNullString)

            If Not objBook Is Nothing Then

                With Me.tvfav.Nodes

                    'If any root node exist check for repeatetion of the
                    'newly added node in the favorite xml i.e. Book
                    If .Count > 0 Then

                        ' Only the first root node is compared. The book may already be there when
                        ' the tree was refreshed from reports.
                        objFirstBook = .Item(0).Tag

                        If Not objFirstBook Is Nothing Then

                            'If the Book already exist at root level, then set bAdded
                            'flag to false, so that it won't add to the tree.This is done
                            'as the root node whould have been added when refresh tree was
                            'launched from reports.
                            If objFirstBook.Name = objBook.Name Then
                                bAdded = False
                            End If

                        End If

                    End If


                    'Add the new node to the tree
                    If bAdded Then
                        objNode = .Add(objBook.Name)
                    End If

                End With

            End If


            'Assign the image to the node
            If (Not objNode Is Nothing) And (Not objBook Is Nothing) Then

                objNode.Tag = objBook

                AssignImageToNode(objNode)
                Me.tvfav.SelectedNode = objNode
            End If

        Catch objExp As Exception
            GNShowErrorMessage(gERR_REFRESH_FAV_TREE, "CKB_Fav::UpdateTree", MsgBoxStyle.Exclamation)
        End Try

    End Sub
#End Region

#Region "Navigate Page"

    '&

    'This public methods takes the full link of the page to be navigated and fills the Favorites tree
    'with respective full link nodes 
    '&
    '@param vsFullLink : Full Link of the page to be navigated 
    '*

    Public Sub ExpandTree(ByVal vsFullLink As String)

        Dim lcount As Integer     'Count for looping
        Dim bEXPAND As Boolean    'Boolean to check expansion
        Dim sleftFullLink As String
        Dim sCompleteLink As String
        Dim bDisplayFlag As Boolean


        Try
            lcount = 1
            bEXPAND = True

            ' The tree is rebuilt first so the search starts from book nodes that are not yet
            ' expanded.
            InitialLoad()           ' Load treeview nodes 

            ' GetLeftFullLink takes its argument ByRef and strips the book part from vsFullLink.
            ' After this call, vsFullLink holds only the part after the first "@kb@".
            sleftFullLink = GetLeftFullLink(vsFullLink)

            ' The tree's path separator is set to "@kb@" so that a node's FullPath has the same
            ' form as the link. Example: book "User Guide" and rest "Intro@kb@Setup" give "User
            ' Guide@kb@Intro@kb@Setup". A link to a book alone is the book's name.
            sCompleteLink = sleftFullLink & "@kb@" & vsFullLink
            If vsFullLink = "" Then sCompleteLink = sleftFullLink

            With tvfav
                .PathSeparator = "@kb@"         ' Set path separator as soft link
            End With

            ' Recurse all nodes and select the required node
            bDisplayFlag = RecurseNodes(tvfav.Nodes, sCompleteLink)
            tvfav.PathSeparator = "\"            ' Back to the separator the level checks split on

            ' If the target was not found, display message "This Topic does not appear in your favourites" and treenode is not selected
            If Not bDisplayFlag Then
                ' If the link is not found, the tree is reloaded before the message so no
                ' half-expanded path stays shown.
                InitialLoad()
                MsgBox(objResource.getString("str" & gIDS_FAV_FULL_LINK.ToString), MsgBoxStyle.Information, "KB Favorites")
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_EXPANDTREE, "CKB_Fav::ExpandTree", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ' Recurse function added as part of defect 1958 fix
    '@ Function:
    'This function will expand all the nodes and load the child nodes. Expand the parent node before recursive.
    '@param NodeCollection: the TreeNodes of the TreeView.
    '@returns Boolean
    'Returns whether the target was found by the recursive call.
    'On error, the function returns false.
    Private Function RecurseNodes(ByVal NodeCollection As TreeNodeCollection, ByVal strLink As String) As Boolean

        Dim xNode As TreeNode
        Static bFound As Boolean = False

        Try
            ' The static flag carries a find up through the recursion; each search from the root starts clear.
            If NodeCollection Is tvfav.Nodes Then bFound = False
            For Each xNode In NodeCollection
                ' Each node is expanded and its placeholder replaced by real children before its
                ' path is compared, so deeper links can be reached in the same pass.
                xNode.ExpandAll()
                If Not (xNode Is Nothing) AndAlso (Not xNode.FirstNode Is Nothing) Then
                    If StrComp(xNode.FirstNode.Tag.ToString, "0", CompareMethod.Text) = 0 Then
                        LoadChildNodes(xNode)
                        xNode.FirstNode.Remove()
                    End If
                End If
                ' The match trims both sides and ignores case.
                If StrComp(Trim(xNode.FullPath), Trim(strLink), CompareMethod.Text) = 0 Then
                    bFound = True
                    tvfav.SelectedNode.Toggle()
                    tvfav.SelectedNode = xNode
                    ' Selecting in code calls AfterSelect directly so the found page is opened.
                    tvfav_AfterSelect(tvfav, New System.Windows.Forms.TreeViewEventArgs(xNode))
                    AssignImageToNode(tvfav.SelectedNode)
                    Exit For
                Else
                    RecurseNodes(xNode.Nodes, strLink)
                End If
            Next
            Return bFound
        Catch objExp As Exception
            Return False
        End Try
    End Function

    ' Get LeftFullLink without the bookmark
    ' This function is to fix defect 2288
    'This function will return the Left part of the fulllink( excluding softlinks).
    '@Function:
    'This function first checks whether the fulllink is a Favourite link or a normal link. 
    'If it is a Favorite link, then it extracts the book name, otherwise the first part of the link
    '@Param rsFullLink: String referring to the fulllink.
    '@Returns String : Book name after extraction.
    '@Returns String : Null in case of error
    Private Function GetLeftFullLink(ByRef rsFullLink As String) As String

        Dim lPos As Integer
        Dim objBookNode As System.Xml.XmlNode
        Dim sBook As String
        Dim sBookQuery As String

        Try

            'check if the RhsFulllink belongs to Fav node
            If Strings.Left(rsFullLink, 3) = "Fav" Then
                lPos = InStr(1, rsFullLink, "@kb@")
                If lPos Then
                    sBook = Strings.Left(rsFullLink, lPos - 1)
                    ' Skips the acro and the four characters of "@kb@". Example: "Fav1@kb@Intro"
                    ' has length 13 with the separator at 5, so the last 13 - 5 - 3 = 5
                    ' characters, "Intro", are kept.
                    rsFullLink = Strings.Right(rsFullLink, Len(rsFullLink) - lPos - 3)
                Else
                    sBook = rsFullLink
                    rsFullLink = Nothing
                End If

                'function can be called before initialization of TOC and BOOK documents
                If mobjKBTOCDOM Is Nothing Then
                    Return Nothing
                End If

                'check if the Book node is present
                sBookQuery = "/KB_Master/KB_Books/Book [Book_Acro='" & sBook & "']"
                objBookNode = mobjKBTOCDOM.SelectSingleNode(sBookQuery)
                If Not objBookNode Is Nothing Then
                    Return objBookNode.SelectSingleNode(msTAG_BOOK_NAME).InnerText
                End If
            End If

            'If it is CA of an usual node return the book name
            lPos = InStr(1, rsFullLink, "@kb@")
            If lPos Then
                sBook = Strings.Left(rsFullLink, lPos - 1)
                rsFullLink = Strings.Right(rsFullLink, Len(rsFullLink) - lPos - 3)
            Else
                sBook = rsFullLink
                rsFullLink = Nothing
            End If

            Return sBook

        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETLEFTFULLLINK, "CKB_Fav::GetLeftFullLink", MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
    End Function
#End Region

#Region "TREEVIEW EVENTS"
    '&
    'This method uses MouseDown event of treeview and handles
    'the right click on that control: it selects the node under the mouse
    'and shows the right click menu.
    '&
    Private Sub tvfav_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvfav.MouseDown
        'This variable used to hold the treenode object
        Dim objNode As TreeNode

        Try
            If e.Button = MouseButtons.Right Then
                objNode = tvfav.GetNodeAt(e.X, e.Y)
                If Not objNode Is Nothing Then
                    tvfav.SelectedNode = objNode
                End If
                ' Right-click selects the node under the cursor first, so Copy Reference Link acts
                ' on that node.
                mnuRightClick.Show(Me, New Point(e.X, e.Y + 25))
            End If

            AssignImageToNode(tvfav.SelectedNode)
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.Exclamation, "KB_Favorites::tvfav_MouseDown()")
        End Try
    End Sub

    '
    'This function handles the MouseMove event of Treeview. It shows the
    'text of the node under the mouse as tooltip.
    '@param Object:	
    '@param Event:	
    '
    'Return:	Nothing
    '*
    Private Sub tvfav_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvfav.MouseMove
        Dim objPoint As Point
        Dim CursorPos As POINTAPI
        Dim node As TreeNode

        Try
            'clear the tooltip text
            Me.ToolTip1.SetToolTip(Me.tvfav, Nothing)

            'get coordinates of the cursor. return 1 is successful.
            If GetCursorPos(CursorPos) = 1 Then
                objPoint = Me.tvfav.PointToClient(New Point(CursorPos.X, CursorPos.Y))

                'Get the node from the position and assign it as a 
                'tooltip text
                node = Me.tvfav.GetNodeAt(objPoint)
                If Not node Is Nothing Then
                    Me.ToolTip1.SetToolTip(Me.tvfav, node.Text)
                End If
            End If
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.Exclamation, "KB_Favorites::tvfav_MouseMove()")
        End Try
    End Sub

    '
    'This procedure navigates to the help topic of the favorites.
    'Includes call of function to get server name
    '
    '@param Object:	
    '@param Event:	
    '
    'Return:	Nothing
    '*
    Private Sub MnuHelp_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHelp.Click
        Try
            Dim objRepository As KB_Utilities.CFavOCXRepository
            Dim objWebInfo As KB_Utilities.cWebInfo
            Dim objRegistry As New KB_Utilities.CRegistry
            objRepository = New KB_Utilities.CFavOCXRepository
            Dim sHelpPath As String

            Dim sServer As String = GNGetKBServer()
            ' Help is not opened when no KB server is known.
            If sServer = vbNullString Then
                Err.Clear()
                GNShowErrorMessage(gERR_INV_SERVER_PATH, "CKB_Fav::HelpClick", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            sHelpPath = objRepository.GetCompleteFilePath(msKB_FAV_HELP_FULL_LINK)

            objWebInfo = New KB_Utilities.cWebInfo
            ' If the help topic file is missing, the "Favorites Link Not Found" page is opened in
            ' its place.
            If Not objWebInfo.CheckFileExists(sHelpPath) Then
                sHelpPath = objRepository.GetCompleteFilePath(msKB_FAV_FNF_FULL_LINK)
            End If

            RaiseEvent navigatepage(sHelpPath, Nothing)
        Catch objExp As Exception
            GNShowErrorMessage(gERR_SHOW_HELPFILE, "CKB_Fav::HelpClick", MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

    '*
    'Returns the index of the last sibling of the given node
    '*
    Public Function GetLastSiblingIndex(ByRef objTreeNode As TreeNode) As Integer
        ' Walks to the end of the sibling list and returns the last index. It returns 0 for
        ' Nothing.
        Dim lngIndex As Integer

        Try
            If Not objTreeNode Is Nothing Then
                Do
                    lngIndex = objTreeNode.Index
                    If objTreeNode.NextNode Is Nothing Then
                        Exit Do
                    End If
                    objTreeNode = objTreeNode.NextNode
                Loop
            End If

            GetLastSiblingIndex = lngIndex
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETLASTSIBLINGINDEX, "CKB_Fav::GetLastSiblingIndex", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'Returns the heading level (H1, H2, H3) of the selected node,
    'Nothing for a book node
    '*
    Public Function GetNodeLevel() As String
        Dim sNodes() As String
        Dim sFullPath As String

        Try
            GetNodeLevel = Nothing

            sFullPath = tvfav.SelectedNode.FullPath
            ' One part is a book, for which Nothing is returned. Two, three and four parts give
            ' H1, H2 and H3. The count relies on a backslash path separator.
            sNodes = sFullPath.Split("\"c)

            If sNodes.Length = 2 Then
                GetNodeLevel = "H1"
            ElseIf sNodes.Length = 3 Then
                GetNodeLevel = "H2"
            ElseIf sNodes.Length = 4 Then
                GetNodeLevel = "H3"
            End If
        Catch objExp As Exception
            GNShowErrorMessage(gERR_GETNODELEVEL, "CKB_Fav::GetNodeLevel", MsgBoxStyle.Exclamation)
        End Try
    End Function

    '*
    'This method implement AfterSelect event of  Tree view control and 
    'Navigates to corresponding Book/HTML page based on node selected.	
    '@param sender	as Object;		
    '@param Event	as TreeViewEventArgs;	
    '
    'Return:	Nothing
    '*
    Private Sub tvfav_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvfav.AfterSelect
        Dim lngDotPos As Integer
        Dim lngSlashPos As Integer
        Dim objTag As Object
        Dim objRepository As KB_Utilities.CFavOCXRepository
        Dim objWebInfo As KB_Utilities.cWebInfo
        Dim objNode As TreeNode
        Dim objNotFoundRepository As KB_Utilities.CFavOCXRepository
        Dim objWordRetriever As KB_WordRetriever.clsWordRetriever
        Dim sBookmark As String
        Dim sFile As String
        Dim sFileType As String
        Dim sFileName As String

        Try
            objWordRetriever = New KB_WordRetriever.clsWordRetriever

            objNode = tvfav.SelectedNode
            If Not objNode Is Nothing Then
                objTag = objNode.Tag
                If Not objTag Is Nothing Then
                    With objTag
                        ' CBook and CHeadings are read late-bound. A tag without these members
                        ' leaves the values empty instead of stopping the handler.
                        Try
                            sFileType = .Filetype
                            sFile = .File
                        Catch objPropExp As Exception
                        End Try
                    End With

                    'The book information of a normal book comes from the book XML
                    If TypeOf objTag Is CBook AndAlso sFileType = vbNullString Then
                        sFileType = GetFileTypeFromBookXML(sFile)
                        sFile = GetFileFromBookXML(sFile)
                    End If

                    If sFileType = msFILE_TYPE_FULL_LINK Then
                        objRepository = New KB_Utilities.CFavOCXRepository
                        sFile = objRepository.GetCompleteFilePath(sFile)
                        ' The type is the three characters after the last dot. Example:
                        ' "page.html" gives "htm" and "notes.doc" gives "doc".
                        lngDotPos = InStrRev(sFile, ".")
                        sFileType = Mid(sFile, lngDotPos + 1, 3)
                    ElseIf InStr(1, sFile, ":") = 0 And InStr(1, sFile, "\\") = 0 And InStr(1, sFile, "//") = 0 And Strings.Left(sFile, 1) <> "/" Then
                        lngDotPos = InStrRev(sFile, ".")
                        sFileType = Mid(sFile, lngDotPos + 1, 3)
                        If LCase(sFileType) = "xml" Then
                            lngSlashPos = InStrRev(sFile, "\")
                            If lngSlashPos > 0 Then
                                sFileName = Strings.Right(sFile, Len(sFile) - lngSlashPos)
                                ' An XML file in a subfolder has its own file name added to the
                                ' path. Example: "books\guide.xml" becomes
                                ' "books\guide.xml\guide.xml" before the favorites location is put
                                ' in front.
                                sFile = sFile & "\" & sFileName
                            End If
                        End If
                        sFile = GetFavBookPath(sFile)
                    End If
                End If
            End If

            'Word documents need Word to be installed
            If LCase(sFileType) = "doc" AndAlso Not objWordRetriever.bCheckifwordInstalled() Then
                MsgBox(objResource.getString("str" & gIDS_MSWORD_NOT_INSTALLED.ToString), MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Only htm and doc targets carry a bookmark. It is cut off the end of the path and
            ' passed on separately.
            If Not Len(sFile) = 0 And (LCase(sFileType) = "htm" Or LCase(sFileType) = "doc") Then
                sBookmark = funReturnBookmark(sFile)
                sFile = Strings.Left(sFile, Len(sFile) - Len(sBookmark))
            End If

            'If the file is not found, navigate to the "Favorites Link Not Found" page
            objWebInfo = New KB_Utilities.cWebInfo
            ' A missing target is replaced by the "Favorites Link Not Found" page.
            If Not objWebInfo.CheckFileExists(sFile) Then
                objNotFoundRepository = New KB_Utilities.CFavOCXRepository
                sFile = objNotFoundRepository.GetCompleteFilePath(msKB_FAV_FNF_FULL_LINK)
                If Len(sFile) <> 0 Then
                    sBookmark = funReturnBookmark(sFile)
                    sFile = Strings.Left(sFile, Len(sFile) - Len(sBookmark))
                End If

                If gbFirstOccurence And Not objWebInfo.CheckFileExists(sFile) Then
                    MsgBox(GNGetResString(gERR_TVFAVAFTERSELECT), MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            ' A page is opened only when gbFirstOccurence is already True and gbNavigatePage is
            ' on. This handler sets gbFirstOccurence to True afterwards, so a run while it is
            ' False only updates the buttons.
            If gbFirstOccurence And gbNavigatePage Then
                RaiseEvent navigatepage(sFile, sBookmark)
            End If

            gbFirstOccurence = True
            UpdateUI()
        Catch objExp As Exception
        End Try
    End Sub

    '*
    'Checks whether the tree has any node at H3 level, which can not be demoted
    '*
    Private Function bDemote(ByVal robjNode As TreeNode) As Boolean
        Dim sNodes() As String
        Dim objNode As TreeNode

        Try
            For Each objNode In robjNode.TreeView.Nodes
                sNodes = objNode.FullPath.Split("\"c)
                If sNodes.Length = 4 Then
                    bDemote = False
                    Exit Function
                End If
            Next

            bDemote = True
        Catch objExp As Exception
            GNShowErrorMessage(gERR_ISUNIQUE, "CKB_Fav::bDemote", MsgBoxStyle.Information)
        End Try
    End Function

    '*
    'Navigates to the node when the tree has a single node
    '*
    Private Sub tvfav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvfav.Click
        Try
            ' With only one node, clicking it does not change the selection and AfterSelect would
            ' not fire, so it is called directly. Its arguments are not read.
            If tvfav.GetNodeCount(False) = 1 Then
                tvfav_AfterSelect(Me, Nothing)
            End If
        Catch objExp As Exception
            MsgBox(objExp.Message, MsgBoxStyle.OkOnly, "KB-Favorites :: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
