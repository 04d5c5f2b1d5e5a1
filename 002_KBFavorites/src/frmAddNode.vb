Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmAddNode
    Inherits System.Windows.Forms.Form

    '************************************************************************************
    '      Name:	ffrmAddNode                                                 *
    '                                                                           *
    '      Description:                                                         *
    '         This form is for adding documents to the favorites tree.          *
    '************************************************************************************

    Private Shared m_vb6FormDefInstance As frmAddNode
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Matched as substrings of the upper-cased full path, not as exact extensions.
    ''' </summary>
    Private Const msHTM As String = ".HTM"
    Private Const msXML As String = ".XML"
    Private Const msBOOK_FILE_PREFIX As String = "BOOK_"

    Private mlngSelNodeIndex As Integer

    Private mobjTreeNodes As System.Windows.Forms.TreeNodeCollection

    Private mbCancelled As Boolean
    Private mbLoaded As Boolean
    ''' <summary>
    ''' Set during a copy and ends with a backslash. It is empty until then.
    ''' </summary>
    Private mstrGUID As String

    '*************List of the string resource constants to be assigned by
    '*the new form instance that is called in Stetic file
    '*so that it works in both English and Chinese versions
    Private Const mIDS_CMDADD As Integer = 7543
    Private Const mIDS_CMDDELETE As Integer = 7544
    Private Const mIDS_CMDCLEAR As Integer = 7545
    Private Const mIDS_LSTKW As Integer = 7546
    Private Const mIDS_CMDBROWSE As Integer = 7547
    Private Const mIDS_CMDOK As Integer = 7548
    Private Const mIDS_CMDCANCEL As Integer = 7549
    Private Const mIDS_FRASEARCHKW As Integer = 7550
    Private Const mIDS_OPTSOURCEDOCNAME As Integer = 7551
    Private Const mIDS_OPTRENAMEDOC As Integer = 7552
    Private Const mIDS_FRMNAME As Integer = 7553
    Private Const mIDS_OPTWITHINCURSEL As Integer = 7554
    Private Const mIDS_OPTATSAMELEVEL As Integer = 7555
    Private Const mIDS_OPTROOTOFFAV As Integer = 7556
    Private Const mIDS_FRMADD As Integer = 7557
    Private Const mIDS_OPTLINKTOCURLOC As Integer = 7558
    Private Const mIDS_optCopyToLocalFavLoc As Integer = 7559

    Public Event evtKeyWordAdded()

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        ' A default instance is registered only while DefInstance is creating one, or when this
        ' form is the entry point's type. Other instances stay independent.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, because it touches buttons created there.
        Form_Initialize_Renamed()
        ' KeyPreview is on, so the form sees key presses before child controls do.
        AddHandler MyBase.KeyDown, AddressOf frmAddNode_KeyDown
    End Sub

    Public Shared Property DefInstance() As frmAddNode
        Get
            ' A disposed default instance is replaced on the next access rather than returned.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmAddNode
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmAddNode)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' Add Keywords to the list of keywords
        Dim lngCount As Integer
        Dim strKeyWord As String
        Try
            strKeyWord = Trim(txtKeyWord.Text)
            ' Rules are checked in this order: "##", then spaces, then duplicates, then length. A
            ' duplicate clears the box, while the other failures keep the text for editing.
            If InStr(strKeyWord, "##") <> 0 Then
                MsgBox(objResource.getString("str7537"))
                txtKeyWord.Focus()
                Exit Sub
            End If

            If InStr(strKeyWord, " ") <> 0 Then
                MsgBox(objResource.getString("str7538"))
                txtKeyWord.Focus()
                Exit Sub
            End If
            For lngCount = 0 To lstKW.Items.Count - 1
                ' The default comparison is case-sensitive, so keywords that differ only in case
                ' are both accepted.
                If strKeyWord = GetItemString(lstKW, lngCount) Then
                    MsgBox(objResource.getString("str7540"), MsgBoxStyle.Information)
                    txtKeyWord.Text = vbNullString
                    cmdAdd.Enabled = False
                    Exit Sub
                End If
            Next
            ' After trimming, an empty entry adds nothing, but it still resets the box and
            ' disables Add.
            If strKeyWord <> vbNullString Then
                If Len(strKeyWord) > 100 Then
                    MsgBox(objResource.getString("str7541"), MsgBoxStyle.Information)
                    txtKeyWord.Focus()
                    Exit Sub
                End If
                lstKW.Items.Add((strKeyWord))
                txtKeyWord.Text = vbNullString
            End If
            txtKeyWord.Text = vbNullString
            txtKeyWord.Focus()
            cmdAdd.Enabled = False
        Catch
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "frmAddNode::cmdAdd_click", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdCancelKW_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelKW.Click
        ' Resets the keyword text box and button
        Try
            txtKeyWord.Text = vbNullString
            cmdAdd.Enabled = False
        Catch
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "frmAddNode::cmdCancelKW_Click", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Removes selected keyword from the keywords list
        ' Resets the delete button
        Dim intValue As Integer
        Try
            ' Only OK deletes. With nothing selected, Text is empty and
            ' no item is removed.
            intValue = MsgBox(objResource.getString("str7539"), MsgBoxStyle.OkCancel)
            If intValue = MsgBoxResult.Ok Then
                If lstKW.Text <> vbNullString Then
                    lstKW.Items.RemoveAt(lstKW.SelectedIndex)
                End If
                cmdDelete.Enabled = False
            End If
        Catch
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "frmAddNode::cmdDelete_Click", MsgBoxStyle.Information)
        End Try
    End Sub


    Private Sub frmAddNode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim tt As System.Windows.Forms.ToolTip
        ' Any close that does not go through a validated OK is reported as cancelled.
        mbCancelled = True
        mbLoaded = True

        Try

            ' The resource strings replace the designer's English captions.
            Me.Text = KBFav_General.GNGetResString(gIDS_KB_FAV_MANAGEMENT)

            Me.frmSelect.Text = KBFav_General.GNGetResString(gIDS_SEL_DOC_TO_ADD)
            Me.frmAdd.Text = KBFav_General.GNGetResString(gIDS_ADD_DOC)
            Me.frmName.Text = KBFav_General.GNGetResString(gIDS_NAME_DOC)
            Me.optAtSameLevel.Text = KBFav_General.GNGetResString(gIDS_SAME_LEVEL_CUR_SEL)
            Me.optWithinCurSel.Text = KBFav_General.GNGetResString(gIDS_WITHIN_CUR_SEL)
            Me.optRootOfFav.Text = KBFav_General.GNGetResString(gIDS_ROOT_OF_FAV)
            Me.optLinkToCurLoc.Text = KBFav_General.GNGetResString(gIDS_LINK_TO_CUR_LOC)
            Me.optCopyToLocalFavLoc.Text = KBFav_General.GNGetResString(gIDS_MOVE_TO_LOCAL_FAV_LOC)
            Me.optRenameDoc.Text = KBFav_General.GNGetResString(gIDS_RENAME_DOC)
            Me.optSourceDocName.Text = KBFav_General.GNGetResString(gIDS_USE_SOURCE_DOC_NAME)
            Me.cmdBrowse.Text = KBFav_General.GNGetResString(gIDS_BROWSE)
            Me.cmdOK.Text = KBFav_General.GNGetResString(gIDS_OK)
            Me.cmdCancel.Text = KBFav_General.GNGetResString(gIDS_CANCEL)
            Me.fraSearchKW.Text = KBFav_General.GNGetResString(gIDS_SEARCHKW)
            Me.lblEnterKW.Text = KBFav_General.GNGetResString(gIDS_ENTERKW)
            Me.cmdAdd.Text = KBFav_General.GNGetResString(gIDS_ADDKW)
            Me.cmdDelete.Text = KBFav_General.GNGetResString(gIDS_DELETEKW)
            Me.cmdCancelKW.Text = KBFav_General.GNGetResString(gIDS_CANCELKW)
            Me.lblAssignKW.Text = KBFav_General.GNGetResString(gIDS_ASSIGNKW)
            tt = Me.ToolTip1
            tt.SetToolTip(Me.cmdAdd, KBFav_General.GNGetResString(mIDS_CMDADD))
            tt.SetToolTip(Me.cmdDelete, KBFav_General.GNGetResString(mIDS_CMDDELETE))
            tt.SetToolTip(Me.cmdCancelKW, KBFav_General.GNGetResString(mIDS_CMDCLEAR))
            tt.SetToolTip(Me.lstKW, KBFav_General.GNGetResString(mIDS_LSTKW))
            tt.SetToolTip(Me.cmdBrowse, KBFav_General.GNGetResString(mIDS_CMDBROWSE))
            tt.SetToolTip(Me.cmdOK, KBFav_General.GNGetResString(mIDS_CMDOK))
            tt.SetToolTip(Me.cmdCancel, KBFav_General.GNGetResString(mIDS_CMDCANCEL))
            tt.SetToolTip(Me.fraSearchKW, KBFav_General.GNGetResString(mIDS_FRASEARCHKW))
            tt.SetToolTip(Me.optSourceDocName, KBFav_General.GNGetResString(mIDS_OPTSOURCEDOCNAME))
            tt.SetToolTip(Me.optRenameDoc, KBFav_General.GNGetResString(mIDS_OPTRENAMEDOC))
            tt.SetToolTip(Me.frmName, KBFav_General.GNGetResString(mIDS_FRMNAME))
            tt.SetToolTip(Me.optWithinCurSel, KBFav_General.GNGetResString(mIDS_OPTWITHINCURSEL))
            tt.SetToolTip(Me.optAtSameLevel, KBFav_General.GNGetResString(mIDS_OPTATSAMELEVEL))
            tt.SetToolTip(Me.optRootOfFav, KBFav_General.GNGetResString(mIDS_OPTROOTOFFAV))
            tt.SetToolTip(Me.frmAdd, KBFav_General.GNGetResString(mIDS_FRMADD))
            tt.SetToolTip(Me.optLinkToCurLoc, KBFav_General.GNGetResString(mIDS_OPTLINKTOCURLOC))
            tt.SetToolTip(Me.optCopyToLocalFavLoc, KBFav_General.GNGetResString(mIDS_optCopyToLocalFavLoc))
            tt = Nothing
        Catch ex As Exception
            GNShowErrorMessage(gERR_INIT_INTERNAL_MEM, "frmAddNode::Form_Load", MsgBoxStyle.Information)
        End Try

    End Sub

    Private Sub Form_Initialize_Renamed()
        '*******************************************************************
        '*   Name:Form_Initialize            *
        '*   Description:Initializes form		
        '*******************************************************************
        Try
            ' -1 means no node is selected until ShowAddDialog stores the caller's index.
            mlngSelNodeIndex = -1
            cmdAdd.Enabled = False
            cmdDelete.Enabled = False
        Catch ex As System.Exception
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "frmAddNode::Form_Initialize_Renamed", MsgBoxStyle.Information)
        End Try

    End Sub

    Private Sub BrowserDoc()
        '*******************************************************************
        '*   Name:BrowseDoc           *
        '*   Inputs:none					*
        '*   Output:Display a File Open dialog to let user select a file						*
        '*   Description:Invokes the Common Dialog control to select a file						*
        '************************************************************************************
        Dim strFileName As String
        Dim strFilter As String
        Dim varPos As Object

        Try
            With cmndlgFileOpen
                .Filter = GNGetResString(gIDS_ALL_SUP_FILES)
                ' Preselects the second pair in the resource filter string.
                .FilterIndex = 2
                '*If the user presses Cancel on the file selection screen,
                '* the script interpretation of the VB code stops so 
                '** must use the Error Handler Trap to avoid message.
                .CancelError = True
                .CancelError = False
                '*Cancel leaves the cleared file name empty, and the typed source path stays.
                .FileName = vbNullString
                .ShowOpen()
                If .FileName = vbNullString Then Exit Sub

                strFileName = GetFileName(.FileName)
                '*Added in WX020955 to remove ambiguity as to where the book TOC is located.
                '*KB-TOC.XML is only allowed if it is part of a book. This shortcut doesn't need a physical file to be
                'placed on the disk.
                If StrComp(strFileName, "KB_TOC.XML", CompareMethod.Text) = 0 Then
                    With Err
                        .Description = GNGetResString(gERR_NO_KB_TOC)
                        .Number = vbObjectError + gERR_NO_KB_TOC
                    End With
                    Call GNShowErrorMessage(0, "frmAddNode::BrowseDoc", MsgBoxStyle.Information)
                    Exit Sub
                End If
                ' The chosen file's extension must appear in the dialog's filter string.
                ' "report.pdf" becomes "*.pdf", found by a case-insensitive substring search. A
                ' name without a dot skips this check.
                varPos = InStrRev(strFileName, ".")
                If varPos <> 0 Then
                    strFilter = Mid(strFileName, CInt(varPos))
                    strFilter = "*" & strFilter
                    If InStr(1, .Filter, strFilter, CompareMethod.Text) = 0 Then
                        With Err
                            .Description = GNGetResString(gERR_FILE_TYPE_NOT_SUPPORTED)
                            .Number = vbObjectError + gERR_FILE_TYPE_NOT_SUPPORTED
                        End With
                        Call GNShowErrorMessage(0, "frmAddNode::BrowseDoc", MsgBoxStyle.Information)
                        Exit Sub
                    Else
                        '*This is to prevent a user from adding an EBK xml file above
                        If StrComp(strFilter, "*.XML", CompareMethod.Text) = 0 Then
                            ' An XML file whose name starts with BOOK_ (in any case) is rejected.
                            If StrComp(Strings.Left(strFileName, 5), msBOOK_FILE_PREFIX, CompareMethod.Text) = 0 Then
                                With Err
                                    .Description = GNGetResString(gERR_NO_BOOK_FILE)
                                    .Number = vbObjectError + gERR_NO_BOOK_FILE
                                End With
                                Call GNShowErrorMessage(0, "frmAddNode::BrowseDoc", MsgBoxStyle.Information)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' The full path is stored only after every check passes, so a rejected file leaves
                ' the previous selection in place.
                txtDocument.Text = .FileName
                SetDocName()
            End With

        Catch err As System.Exception
            GNShowErrorMessage(gERR_BROWSERDOC, "frmAddNode::BrowseDoc", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub SetDocName()
        '*******************************************************************
        '*   Name:SetDocName          *
        '*   Inputs:                           *
        '*	      none	                        *
        '*   Output:                           *
        '*       None	                        *
        '*******************************************************************
        '*   Description:This funtion displays "file name" in the TextBox 
        '*		"Name Document" when "use source document name" is clicked
        '******************************************************************
        Dim sName As String

        Try

            ' The name is refreshed only while Rename is not chosen, so a typed name is never
            ' overwritten.
            If optRenameDoc.Checked = False Then
                ' Get the title for the selected document
                sName = GetFileName(txtDocument.Text)
                ' Dots become spaces, so "report.v2.pdf" gives the name "report v2 pdf".
                sName = Replace(sName, ".", " ")
                txtDocName.Text = sName
            End If
            Exit Sub

        Catch err As System.Exception
            GNShowErrorMessage(gERR_SETDOCNAME, "frmAddNode::SetDocName", MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' A backslash takes precedence, and a forward slash is used only when the path has no
    ''' backslash. "C:\a\b.txt" gives "b.txt", and "x/y.htm" gives "y.htm". A path with no separator
    ''' is returned unchanged.
    ''' </summary>
    Private Function GetFileName(ByVal spath As String) As String
        '*******************************************************************
        '*   Name:GetFilename				*
        '*   case: Gets filename from complete path			*
        '*   Inputs:         FullPath            *
        '*             string  spath				*
        '*   Output:         FileName            *
        '*	      string					*
        '*******************************************************************
        Dim n As String

        Try
            GetFileName = spath
            n = InStrRev(spath, "\")
            If CDbl(n) <> 0 Then
                GetFileName = Strings.Right(spath, CInt(Len(spath) - CDbl(n)))
            Else
                n = InStrRev(spath, "/")
                If CDbl(n) <> 0 Then
                    GetFileName = Strings.Right(spath, CInt(Len(spath) - CDbl(n)))
                End If
            End If


        Catch err As System.Exception
            GetFileName = vbNullString
            GNShowErrorMessage(gERR_GETFILENAME, "frmAddNode::GetFileName", MsgBoxStyle.Information)
        End Try
    End Function

    Private Function Validate_Renamed() As Boolean
        '*******************************************************************
        '*   Name:Validate               *
        '*******************************************************************
        Dim objControl As System.Windows.Forms.Control
        Dim objTreeNode As System.Windows.Forms.TreeNode
        Dim bFileCopied As Boolean
        Dim intFirstDoc As Integer
        Dim intDocIndex As Integer
        Dim objfavorites As KB_Utilities.CFavorites
        Dim objFileCopy As KB_FileCopy.clsFileCopy
        Dim objFileSystem As Interop.Scripting.FileSystemObject
        Dim objWebInfo As KB_Utilities.cWebInfo
        Dim strDest As String
        Dim arrSplit() As String   '/* Array used for the Split function */
        Dim lRetVal As Boolean
        lRetVal = False
        intFirstDoc = -1
        ' The extension test uses substring matching, so DOCX, HTML and similar extensions also
        ' refresh the document name. A path with no dot is skipped.
        arrSplit = Split(txtDocument.Text, ".")
        If UBound(arrSplit) > 0 Then
            If InStrRev(UCase(arrSplit(UBound(arrSplit))), "DOC") > 0 _
            Or InStrRev(UCase(arrSplit(UBound(arrSplit))), "HTM") > 0 _
            Or InStrRev(UCase(arrSplit(UBound(arrSplit))), "HTML") > 0 _
            Or InStrRev(UCase(arrSplit(UBound(arrSplit))), "PDF") > 0 _
            Or InStrRev(UCase(arrSplit(UBound(arrSplit))), "TXT") > 0 Then
                SetDocName()
            End If
        End If
        Try
            ' Does the user have a path in the Source Document text box?
            If Len(Trim(txtDocument.Text)) = 0 Then
                objControl = txtDocument
                With Err
                    .Description = GNGetResString(gERR_NO_FILES_SELECTED)
                    .Number = vbObjectError + gERR_NO_FILES_SELECTED
                    .Raise(.Number)
                End With

            End If

            ' Does the source document that the used typed in actually exist?
            objWebInfo = New KB_Utilities.cWebInfo
            If objWebInfo.CheckFileExists(txtDocument.Text) = False Then
                ' No, the source document does not exist
                ' let the user type a different source document path
                With Err
                    .Description = GNGetResString(gERR_INV_FILE)
                    .Description = Replace(.Description, "%s", txtDocument.Text)
                    .Number = vbObjectError + gERR_INV_FILE
                    objControl = txtDocument
                    .Raise(.Number)
                End With
            End If

            ' Does the user have a favorite name in the document text box?
            If Len(Trim(txtDocName.Text)) = 0 Then
                objControl = txtDocName
                With Err
                    .Description = GNGetResString(gERR_INV_DOC_NAME)
                    .Number = vbObjectError + gERR_INV_DOC_NAME
                    .Raise(.Number)
                End With
            End If

            ' Is there a favorite name allready using the name that the user has typed in at the same node level?
            If IsValidDocName(Trim(txtDocName.Text)) = False Then
                txtDocName.Focus()
                Validate_Renamed = False
                Exit Function
            End If
            ' Checks for a duplicate name only among the target's siblings. The start node depends
            ' on GetAddDocumentTo: 3 starts at the first root node, 2 starts at the selected index,
            ' and 1 starts at the selected node's first child. An empty collection skips the check.
            If mobjTreeNodes.Count <> 0 Then
                ' get the first item in the collection of tree nodes.
                Select Case GetAddDocumentTo()
                    Case glngROOT_FAV
                        objTreeNode = mobjTreeNodes.Item(0).TreeView.Nodes.Item(0)
                    Case glngSAME_LEVEL
                        objTreeNode = mobjTreeNodes.Item(mlngSelNodeIndex)
                    Case glngWITHIN_CUR_SEL
                        objTreeNode = mobjTreeNodes.Item(mlngSelNodeIndex).FirstNode
                End Select
                If Not objTreeNode Is Nothing Then
                    If Not objTreeNode Is Nothing Then
                        intDocIndex = objTreeNode.Index
                        ' Steps by index through the start node's siblings, taking each next index
                        ' from NextNode. The loop ends at the last sibling or at a missing node, and
                        ' a name match raises 3037. The comparison is exact and case-sensitive
                        ' against the trimmed name.
                        Do While True
                            ' Get a reference to the tree node (a child's siblings for case 1)
                            objTreeNode = If(objTreeNode.Parent Is Nothing, objTreeNode.TreeView.Nodes, objTreeNode.Parent.Nodes).Item(intDocIndex)

                            ' This is how we skip over a node
                            ' if for some reason it is blank.
                            If Not objTreeNode Is Nothing Then
                                ' Wait! Is this node the new document that is being added
                                ' more than once.  This could happen if the KB already exists
                                ' and the user is trying to import another KB with the same name
                                If objTreeNode.Text = Trim(txtDocName.Text) Then
                                    objControl = txtDocName
                                    With Err
                                        .Description = GNGetResString(gERR_DOCUMENT_NAME_EXIST)
                                        .Number = vbObjectError + gERR_DOCUMENT_NAME_EXIST
                                        .Raise(.Number)
                                    End With
                                End If
                                ' Is this the last node to check?
                                If objTreeNode.NextNode Is Nothing Then
                                    ' Yes, in this case the we are done reading nodes
                                    Exit Do
                                End If
                            Else
                                ' exit endless loop in case of null object 
                                Exit Do
                            End If

                            ' Set the index to the next node
                            If Not objTreeNode.NextNode Is Nothing Then
                                intDocIndex = objTreeNode.NextNode.Index
                            End If
                        Loop
                    End If
                End If
            End If

            ' Must check to see if the file has been copied to the favorites
            ' location
            bFileCopied = False
            If optCopyToLocalFavLoc.Checked Then
                objFileSystem = New Interop.Scripting.FileSystemObjectClass
                ' Try to copy the file to the favorites location
                objfavorites = New KB_Utilities.CFavorites

                strDest = objfavorites.Location
                ' Make sure that there is a backslash between the favorites location and
                ' the GUID
                If Strings.Right(strDest, 1) <> "\" And Strings.Right(strDest, 1) <> "/" Then
                    strDest = strDest & "\"
                End If

                ' Create the GUID string for creating the folder
                mstrGUID = CreateGUIDKey()
                ' mstrGUID keeps its trailing backslash. GetDocumentPath builds the returned
                ' relative path from it, so this step must run before that call.
                mstrGUID = mstrGUID & "\"
                strDest = strDest & mstrGUID
                ' Need to create the folder
                objFileSystem.CreateFolder(strDest)
                strDest = strDest & GetFileName(txtDocument.Text)

                ' This is a substring test on the upper-cased full path, so ".HTML" also matches
                ' and takes the clsFileCopy route. Every other file is copied with CopyFile, which
                ' overwrites an existing file.
                If InStr(1, UCase(txtDocument.Text), msHTM) <> 0 Or InStr(1, UCase(txtDocument.Text), msXML) <> 0 Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    objFileCopy = New KB_FileCopy.clsFileCopy
                    ' The page goes into a folder of its own name, where GetDocumentPath and
                    ' CKB_Fav.tvfav_AfterSelect find it: 008 takes a last segment with a dot as a file.
                    bFileCopied = objFileCopy.mbCopyFiles(0, 0, txtDocument.Text, strDest & "\")
                    If bFileCopied = False Then
                        GNShowErrorMessage(gERR_COPYING_FILE, "frmAddNode::Validate", MsgBoxStyle.Information)
                    End If
                Else
                    objFileSystem.CopyFile(txtDocument.Text, strDest, True)
                    bFileCopied = True
                End If
            Else
                bFileCopied = True
            End If

            ' Was the file copied?
            If bFileCopied Then
                lRetVal = True

                '20030109: Encorporates change for id WX020456 & WX020109.
                If gbFavoritesAdded = False Then
                    MsgBox(objResource.getString("str" & gIDS_RESTART_KB), MsgBoxStyle.Information, "Knowledge Builder")
                    gbFavoritesAdded = True
                End If
            Else
                lRetVal = False
            End If

        Catch err As System.Exception
            ' default to not validated
            lRetVal = False
            GNShowErrorMessage(gERR_VALIDATE_DATA, "frmAddNode::Validate", MsgBoxStyle.Information)

            ' Did the user omit data?
            If Not objControl Is Nothing Then
                ' Yes, set the focus to the source of the error
                objControl.Focus()
            End If
        End Try
        Return lRetVal
    End Function

    Private Sub frmAddNode_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        '*************************************************
        '*  Name:frmAddNode_KeyDown
        '*  In:   frmAddNode (KeyPreview)
        '*  Out:  Sub
        '* Desc:  Escape cancels the dialog as cmdCancel does
        '************************************************
        Try
            If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
                cmdCancel_Click(cmdCancel, New System.EventArgs)
            End If

        Catch err As System.Exception
            GNShowErrorMessage(gERR_FRMADDNODE_KEYDOWN, "frmAddNode::frmAddNode_KeyDown", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        '*************************************************
        '*  Name:cmdBrowse_Click
        '*  In:   cmdBrowse
        '*  Out:  Sub
        '* Desc:  	  On Click event of cmdBrowse
        '*         Calls BrowseDoc that displays COmmonDialog
        '*             and allows user to select file
        '************************************************
        Try
            BrowserDoc()
        Catch err As System.Exception
            GNShowErrorMessage(gERR_CMDBROWSE_CLICK, "frmAddNode::cmdBrowse_Click", MsgBoxStyle.Information)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        '*************************************************
        '*  Name:  cmdCancel_Click
        '*  In:     frmAddNode
        '*  Out:    Sub
        '* Desc: Marks the dialog as cancelled and closes the form
        '*************************************************
        Try
            mbCancelled = True
            ' mbCancelled is already True from Load and ShowAddDialog. Closing the window by other
            ' means also counts as cancel.
            Me.Close()

        Catch err As System.Exception
            GNShowErrorMessage(gERR_CMDCANCEL_CLICK, "frmAddNode::cmdCancel_Click", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        '*************************************************
        '*  Name:cmdOK_Click
        '*  In:   frmAddNode
        '*  Out:  Sub
        '* Desc:  	Calls function Validate
        '*             Hides the form(Allows caller to access class variables)
        '************************************************
        Try
            If Validate_Renamed() = True Then
                ' Cleared only after validation, and a copy when that option is chosen, has
                ' succeeded.
                mbCancelled = False
                ' DialogResult rather than Close ends ShowDialog while keeping the controls
                ' readable (Hide would leave the other forms disabled under Mono).
                ' GetDocumentPath, GetDocumentName and Addsearchwords read them afterwards.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

        Catch err As System.Exception
            GNShowErrorMessage(gERR_CMDOK_CLICK, "frmAddNode::cmdOk_Click", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub lstKW_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstKW.SelectedIndexChanged
        '*************************************************
        '*  Name:lstKW_SelectedIndexChanged
        '*  In:   lstKW
        '*  Out:  Sub
        '* Desc:  Enable delete selected keyword
        '************************************************
        Try
            ' Fires even when the selection is cleared. cmdDelete checks lstKW.Text before
            ' removing anything.
            cmdDelete.Enabled = True

        Catch err As System.Exception
            GNShowErrorMessage(gERR_LSTKW_SELINDEXCHANGED, "frmAddNode::lstKW_SelectedIndexChanged", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub optRenameDoc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optRenameDoc.CheckedChanged
        '*************************************************
        '*  Name:optRenameDoc_CheckedChanged
        '*  In:   optRenameDoc
        '*  Out: Sub
        '* Desc:   When checked you can enable the textbox 
        '*		for editing
        '************************************************
        Try
            ' The late-bound call on eventSender relies on Option Strict Off.
            If eventSender.checked = True Then
                txtDocName.ReadOnly = False
                txtDocName.Focus()
            End If

        Catch err As System.Exception
            GNShowErrorMessage(gERR_OPTRENAMEDOC_CHECKEDCHANGED, "frmAddNode::optRenameDoc_CheckedChanged", MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub optSourceDocName_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSourceDocName.CheckedChanged
        '*************************************************
        '*  Name:optSourceDocName_CheckedChanged
        '*  In:   optRenameDoc
        '*  Out:  Sub
        '* Desc: When you check this option buttun
        '*       you display the original file name  
        '*      (editbox is write protected to avoid any changes)
        '************************************************
        Try
            ' CheckedChanged also fires when an option is unchecked, so it acts only on the newly
            ' checked button.
            If eventSender.Checked = True Then
                Call SetDocName()
                txtDocName.ReadOnly = True
            End If

        Catch err As System.Exception
            GNShowErrorMessage(gERR_OPTSRCDOCNAME_CHECKEDCHANGED, "frmAddNode::optSourceDocName_CheckedChanged", MsgBoxStyle.Information)
        End Try
    End Sub

    '**************************************************************
    '*Methods
    Public Function ShowAddDialog(ByVal sCurLevel As String, ByVal lngSelNode As Integer, ByRef robjNodes As System.Windows.Forms.TreeNodeCollection) As Boolean
        '*******************************************************************
        '*  Name:        	ShowAddDialog	 			                *
        '******************************************************************
        Try
            ' The dialog starts out cancelled, so only a successful OK changes the result.
            mbCancelled = True
            ShowAddDialog = False
            ' This keeps the caller's collection. Validate reads the current nodes from it when OK
            ' is pressed.
            mobjTreeNodes = robjNodes
            mlngSelNodeIndex = lngSelNode
            ' A negative or zero index is clamped to 0, which Validate later uses as a tree item
            ' index.
            If mlngSelNodeIndex <= 0 Then
                mlngSelNodeIndex = 0
            End If
            ' With no current level, only "At root of favorites" can be chosen. With "H3", only
            ' "Within current selection" is disabled.
            If sCurLevel = vbNullString Then
                optAtSameLevel.Enabled = False
                optWithinCurSel.Enabled = False
                optRootOfFav.Checked = True
            ElseIf sCurLevel = "H3" Then
                optWithinCurSel.Enabled = False
            End If
            ' display the dialog from the form
            ShowDialog()

            ' have the user canceled?

            ' no, return true
            ShowAddDialog = Not mbCancelled
        Catch err As System.Exception
            ShowAddDialog = False
            GNShowErrorMessage(gERR_SHOWADDDIALOG, "frmAddNode::ShowAddDialog", MsgBoxStyle.Information)
        End Try
    End Function

    '************************************************************************************
    '      Name:GetDocumentPath 	                                            *
    '                                                                           *
    '      Description:                                                         *
    '         Return the path of added documents							        *
    '         from calls                                                        *
    '************************************************************************************
    Public Function GetDocumentPath() As String
        Try
            ' This returns a path relative to the favorites location only when copying. When
            ' linking, it returns the full source path as typed.
            If optCopyToLocalFavLoc.Checked Then
                Dim SFileName As String
                Dim sExtension As String

                SFileName = GetFileName(txtDocument.Text)
                ' The extension is the text after the last dot: "page.htm" gives "htm". A name
                ' with no dot yields the whole name.
                sExtension = Strings.Right(SFileName, Len(SFileName) - InStrRev(SFileName, "."))
                If StrComp(sExtension, "htm", CompareMethod.Text) = 0 Or StrComp(sExtension, "html", CompareMethod.Text) = 0 Then
                    ' For htm or html, the name is repeated as a folder, giving
                    ' "<guid>\page.htm\page.htm". Other types give "<guid>\a.pdf".
                    GetDocumentPath = mstrGUID & SFileName & "\" & SFileName
                Else
                    GetDocumentPath = mstrGUID & SFileName
                End If
            Else
                GetDocumentPath = txtDocument.Text
            End If

        Catch ex As System.Exception
            GetDocumentPath = vbNullString
            Err.Raise(CInt("frmAddNode::GetDocumentPath"), ex.Message)
        End Try
    End Function

    '************************************************************************************
    '      Name:GetDocumentName		                                        *
    '                                                                           *
    '      Description:                                                         *
    '         Returns the document names of added documents						        *
    '                                                                           *
    '************************************************************************************
    Public Function GetDocumentName() As String
        Try
            ' Trimmed so that it matches the name that Validate checked.
            GetDocumentName = Trim(txtDocName.Text)
        Catch err As System.Exception
            GetDocumentName = vbNullString
            GNShowErrorMessage(gERR_GETDOCUMENTNAME, "frmAddNode::GetDocumentName", MsgBoxStyle.Information)
        End Try
    End Function

    '************************************************************************************
    '      Name:GetAddDocumentTo 		                                        *
    '                                                                           *
    '      Description:                                                         *
    '         Returns the selected radio option from the "Add"-frame						  *
    '                                                                           *
    '************************************************************************************
    Public Function GetAddDocumentTo() As Integer
        ' 1 means within the selection and is the default, 2 means the same level, and 3 means the
        ' root. Validate and callers depend on these numbers.
        Try
            '*if nothing is selected Add to the given location.
            GetAddDocumentTo = glngWITHIN_CUR_SEL
            If optAtSameLevel.Checked = True Then
                GetAddDocumentTo = glngSAME_LEVEL
            ElseIf optRootOfFav.Checked = True Then
                GetAddDocumentTo = glngROOT_FAV
            End If

        Catch err As System.Exception
            ' On failure this falls back to the root.
            GetAddDocumentTo = glngROOT_FAV
            GNShowErrorMessage(gERR_GETADDDOCUMENTTO, "frmAddNode::GetAddDocumentTo", MsgBoxStyle.Information)
        End Try
    End Function

    Public Function Loaded() As Boolean
        Try
            ' Set in Load and never cleared here, so this stays True once the form has loaded.
            Loaded = mbLoaded
        Catch err As System.Exception
            GNShowErrorMessage(gERR_LOADED, "frmAddNode::Loaded", MsgBoxStyle.Information)
        End Try
    End Function

    Private Sub txtKeyWord_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtKeyWord.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Try
            ' Any keystroke enables Add, even one that leaves the box empty.
            cmdAdd.Enabled = True 'WX020177
            ' Enter applies the same rules as the Add button. Keep both in step: no "##", no
            ' spaces, no exact duplicate, and at most 100 characters.
            If KeyAscii = 13 And txtKeyWord.Text <> vbNullString Then
                Dim strKeyWord As String
                Dim lngCount As Integer
                ' Add Keywords to the list of keywords
                strKeyWord = Trim(txtKeyWord.Text)
                If InStr(strKeyWord, "##") <> 0 Then
                    MsgBox(objResource.getString("str7537"))
                    txtKeyWord.Focus()
                    Exit Sub
                End If

                If InStr(strKeyWord, " ") <> 0 Then
                    MsgBox(objResource.getString("str7538"))
                    txtKeyWord.Focus()
                    Exit Sub
                End If
                For lngCount = 0 To lstKW.Items.Count - 1
                    If strKeyWord = GetItemString(lstKW, lngCount) Then
                        MsgBox(objResource.getString("str7540"), MsgBoxStyle.Information)
                        txtKeyWord.Text = vbNullString
                        cmdAdd.Enabled = False
                        Exit Sub
                    End If
                Next
                If strKeyWord <> vbNullString Then
                    If Len(strKeyWord) > 100 Then
                        MsgBox(objResource.getString("str7541"), MsgBoxStyle.Information)
                        txtKeyWord.Focus()
                        Exit Sub
                    End If
                    lstKW.Items.Add((strKeyWord))
                    txtKeyWord.Text = vbNullString
                End If
                txtKeyWord.Text = vbNullString
                cmdAdd.Enabled = False
            End If
        Catch err As System.Exception
            MsgBox("Error : " & err.Message & vbCr & "frmAddNode::txtkeyword_keypress", MsgBoxStyle.Information)
        Finally
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        End Try
    End Sub

    Public Sub Addsearchwords()
        'encorporates change for id WX030144

        Dim lngcount As Integer
        Dim objFavSearchWords As KB_Utilities.cFavSearchWords
        Dim strKeyWords() As String
        '   Add the keywords to the Search Words Pane
        objFavSearchWords = New KB_Utilities.cFavSearchWords
        Try
            If lstKW.Items.Count >= 0 Then
                ' An upper bound of Count gives Count+1 slots. With 2 keywords, slot 2 stays
                ' Nothing, and blank items also leave Nothing in their slot.
                ReDim Preserve strKeyWords(lstKW.Items.Count)
            End If
            For lngcount = 0 To lstKW.Items.Count - 1
                ' Now look for the Keywords added from the "Edit Keywords dialog"
                If Trim(GetItemString(lstKW, lngcount)) <> vbNullString Then
                    strKeyWords(lngcount) = GetItemString(lstKW, lngcount)
                End If
            Next
            If lstKW.Items.Count <> 0 Then
                ' The keywords are keyed by GetDocumentPath. Call this only after a successful OK,
                ' so that mstrGUID and txtDocument hold the final values.
                objFavSearchWords.AddFavSearchWords(strKeyWords, GetDocumentPath)

                ' Raised only when at least one keyword was stored.
                RaiseEvent evtKeyWordAdded()
            End If

        Catch ex As System.Exception
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "frmAddNode::AddSearchwords", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
