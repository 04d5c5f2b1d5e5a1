' Shows knowledge-base booksets as a tree of bookset roots, categories, books and headings, and
' turns selections, menu commands and incoming links into navigation events, printing, copying and
' favourites. InitialLoad fills globals and calls TreeLoad, which adds roots, then categories,
' then books, because books are placed by category child index. BeforeExpand swaps a book's
' placeholder child for headings read from its XML contents file. Each node's Tag is a key that
' other methods parse: "<KB>", segments joined by "@kb@", then "<-KB->" with a location and
' "</KB/>" with a file type. Globals such as gsnode, the recorded node, and gboolflag carry shared
' state.
Option Strict Off
Option Explicit On 
Imports KB_Utilities
Imports Microsoft.VisualBasic.Compatibility

Public Class KB_TreeView
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Raised after the context menu has saved the selected node's link to favourites, and relayed
	''' by hlvHitResult_evtNewKBLinkAddedToFavorites; the sender is this control and the arguments
	''' are Nothing.
	''' </summary>
	Public Event evtNewKBLinkAddedToFavorites(ByVal Sender As Object, ByVal e As System.EventArgs)
	''' <summary>
	''' Raised to show a page: spath is a file path, sometimes with a "#" bookmark already attached
	''' as ExpandTree builds it, and sbookmark is the bookmark split off by tvwKB_AfterSelect, or
	''' Nothing from the other raisers.
	''' </summary>
	Public Event navigatepage(ByVal spath As String, ByVal sbookmark As String)

    ''' <summary>
    ''' True when changenodebackcolor finds that the node being left sits two levels under a node
    ''' named exactly "My Favorites"; while it is set, ShowInContents returns at once without
    ''' searching the tree.
    ''' </summary>
    Private bMyFavourite As Boolean

	''' <summary>
	''' InitializeComponent has to run first, because UserControl_Initialize writes resource
	''' captions onto the menu items the designer creates; SetResource is called before that caption
	''' pass reads objResource.
	''' </summary>
	Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Call SetResource()

        Call UserControl_Initialize()

	End Sub

	''' <summary>
	''' Keeps the tree's tooltip on the text of the node under the pointer. On Error Resume Next
	''' lets any failing step be skipped, so pointer movement never brings up an error box.
	''' </summary>
	Private Sub tvwKB_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles tvwKB.MouseMove

        On Error Resume Next
        Dim nodCurrent As System.Windows.Forms.TreeNode

        nodCurrent = tvwKB.GetNodeAt(eventArgs.X, eventArgs.Y)

        If Not (nodCurrent Is Nothing) Then
            If nodCurrent.Tag <> ToolTip1.GetToolTip(tvwKB) Then
                ToolTip1.SetToolTip(tvwKB, nodCurrent.Text)
            End If
        Else
            ' Over empty space the tooltip is cleared, so it does not keep showing the last node's
            ' text.
            ToolTip1.SetToolTip(tvwKB, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Any exception that escapes LoadResourceFile is shown here. Message texts come from
    ''' objResource.getString with a key of "str" followed by an error constant, the pattern every
    ''' handler in this control uses for its error box.
    ''' </summary>
    Private Sub UserControl_Initialize()


        Try

            'Initiates the resource file

            Call LoadResourceFile()

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_LOADRESOURCEFILE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - UserControl_Initialize ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Sets the context-menu captions in order from resource strings; if one lookup throws, the
    ''' captions after it keep their designer text and a single message box reports the failure.
    ''' </summary>
    Private Sub LoadResourceFile()

        Try

            mnuCloseAll.Text = objResource.getString("str" & gERR_CLOSE_ALL)
            MnuPrint.Text = objResource.getString("str" & gERR_PRINT)

            mnuPrint_CurrentNode.Text = objResource.getString("str" & gERR_CURRENT_NODE)
            mnuPrint_CompleteSection.Text = objResource.getString("str" & gERR_COMPLETE_SECTION)
            mnuPrint_EntireBook.Text = objResource.getString("str" & gERR_ENTIRE_BOOK)
            mnuFavorites.Text = objResource.getString("str" & gERR_ADDTOFAV)
            mnuCopy.Text = objResource.getString("str" & gERR_COPYREFLINK)
            mnuHelp.Text = objResource.getString("str" & gERR_HELP)

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_LOADING_RES) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - LoadResourceFile ")
            Exit Sub


        End Try

    End Sub

    Private Sub tvwKB_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles tvwKB.MouseDown
        Dim parentNode As TreeNode
        Try
            If eventArgs.Button = Windows.Forms.MouseButtons.Right Then

                Dim tempnode As TreeNode
                Dim strTempKey As String
                Dim strTempKeytype As String
                Dim strParent As String

                tempnode = tvwKB.GetNodeAt(eventArgs.X, eventArgs.Y)

                If Not tempnode Is Nothing Then
                    tvwKB.SelectedNode = tempnode
                Else
                    ' A click on empty space falls back to the first root. gboolflag is held True
                    ' only around the assignment, so tvwKB_AfterSelect neither records this node
                    ' in gsnode nor highlights it; on an empty tree Nodes(0) throws and the catch
                    ' shows the error.
                    gboolflag = True
                    tvwKB.SelectedNode = tvwKB.Nodes(0)
                    gboolflag = False
                End If

                ' The first four characters are the link type prefix; book and heading keys
                ' written by this control begin with "<KB>".
                strTempKeytype = Strings.Left(tvwKB.SelectedNode.Tag, 4)

                If InStr(1, tvwKB.SelectedNode.Tag, "@kb@", vbTextCompare) > 0 And StrComp(strTempKeytype, "<KB>") = 0 Then

                    mnuPrint_CurrentNode.Enabled = True
                    mnuPrint_CompleteSection.Enabled = True
                    mnuPrint_EntireBook.Enabled = True
                    mnuFavorites.Enabled = True
                    mnuCopy.Enabled = True

                    If cWebInfo.miParent = mintWinParentValue Then
                        MnuPrint.Enabled = True
                    Else
                        MnuPrint.Enabled = False
                    End If

                    ' A key built with a file type ends with "</KB/>" and that type, so the last
                    ' four characters hold it: a key ending "</KB/>html" gives "html", one ending
                    ' "</KB/>htm" gives "/htm", whose last three still match "htm".
                    strTempKey = Strings.Right(tvwKB.SelectedNode.Tag, 4)

                    ' Printing the current node stays on only for htm, html or xml endings, or for
                    ' a doc ending when the Tag also holds "<-KB->"; And binds tighter than Or, so
                    ' that location test applies only to doc. A key ending "</KB/>pdf" matches
                    ' none and turns the item off.
                    If Not (StrComp(Strings.Right(strTempKey, 3), "htm", CompareMethod.Text) = 0 Or _
                    StrComp(Strings.Right(strTempKey, 4), "html", CompareMethod.Text) = 0 Or _
                    StrComp(Strings.Right(strTempKey, 3), "xml", CompareMethod.Text) = 0 Or _
                    StrComp(Strings.Right(tvwKB.SelectedNode.Tag, 3), "doc", CompareMethod.Text) = 0 And _
                    InStr(1, tvwKB.SelectedNode.Tag, "<-KB->", CompareMethod.Text) > 0) Then
                        mnuPrint_CurrentNode.Enabled = False
                    End If

                    ' Heading nodes made from HName entries of type "none" carry no "</KB/>"
                    ' location, so they cannot be added to favourites.
                    If InStr(1, tvwKB.SelectedNode.Tag, "</KB/>", CompareMethod.Text) <= 0 Then
                        mnuFavorites.Enabled = False
                    End If

                    If InStr(tvwKB.SelectedNode.Tag, "@kb@") > 0 Then
                        mnuCopy.Enabled = True
                    Else
                        mnuCopy.Enabled = False
                    End If

                    ' A node whose parent Tag lacks "@kb@" is a book directly under a category or
                    ' root, and printing its complete section is turned off. A parent whose Tag is
                    ' Nothing gives InStr 0, so it counts the same.
                    parentNode = tvwKB.SelectedNode.Parent

                    If Not parentNode Is Nothing Then
                        If InStr(1, parentNode.Tag, "@kb@") = 0 Then
                            mnuPrint_CompleteSection.Enabled = False
                        End If
                    End If

                Else
                    ' Category nodes and book placeholders, whose Tags lack "@kb@", end up here.
                    mnuFavorites.Enabled = False
                    mnuCopy.Enabled = False
                    MnuPrint.Enabled = False
                End If

                ' Anything whose Tag mentions "My Favorites", in any letter case, cannot be
                ' printed or added again, even after the branch above enabled those items.
                If InStr(1, tvwKB.SelectedNode.Tag, "My Favorites", CompareMethod.Text) > 0 Then
                    MnuPrint.Enabled = False
                    mnuFavorites.Enabled = False
                End If

                ' The menu opens 20 pixels below the pointer, in this control's coordinates.
                mnuRightClick.Show(Me, New System.Drawing.Point(eventArgs.X, eventArgs.Y + 20))
            End If
            parentNode = Nothing

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_RIGHT_MENU) & " "
            gstrMsg += (": " & ex.Message)

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - tvwKB_MouseDown ")

        End Try

    End Sub

    ''' <summary>
    ''' At run time only, synchronises the contents when Docs\KB_Selection.xml exists under the
    ''' server path; in the designer nothing is touched.
    ''' </summary>
    Private Sub UserControl_InitProperties()
        Try

            Dim strFilePath As String
            Dim clsWebInfo As cWebInfo

            If Not DesignMode Then


                strFilePath = gstrKBServer & "Docs\" & "KB_Selection.xml"

                clsWebInfo = New cWebInfo

                If clsWebInfo.CheckFileExists(strFilePath) Then

                    SyncContents()

                End If


            End If

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_LOADRESOURCEFILE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - UserControl_InitProperties ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Sizes the tree from the control's size in twips. Above 500 twips of height the tree is 20
    ''' twips narrower than the control, starts 10 twips from the left and is 100 twips shorter: at
    ''' 15 twips per pixel a 300-pixel-high control (4500 twips) gives a tree of 4400 twips, about
    ''' 293 pixels. Smaller controls leave the tree 45 twips high.
    ''' </summary>
    Private Sub KB_TreeView_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize


        Try

            If VB6.PixelsToTwipsY(Me.Height) > 500 Then

                With tvwKB
                    .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 20)
                    .Left = VB6.TwipsToPixelsX(10)
                    .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 100)
                End With

            Else

                tvwKB.Height = VB6.TwipsToPixelsY(45)

            End If

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_RESIZE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - UserControl_Resize ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' vlngColor is an OLE colour with red in the low byte, so 255 gives red and &amp;HFF0000 gives
    ''' blue. Failures are raised again through Err.Raise with this routine named as the source,
    ''' leaving the caller to handle them.
    ''' </summary>
    Public Sub ChangeColor(ByVal vlngColor As Integer)

        Try

            Me.BackColor = System.Drawing.ColorTranslator.FromOle(vlngColor)

        Catch ex As Exception
            Err.Raise(Err.Number, "KB Tree Property Page - ChangeColor ", ex.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Each VB6 helper returns a new Font with one attribute changed, so the four calls chain:
    ''' name, then size, then bold, then italic, each starting from the previous result.
    ''' </summary>
    Public Sub ChangeFont(ByVal vintSize As Short, ByVal vstrName As String, ByVal blnBold As Boolean, ByVal blnItalic As Boolean)

        Try
            tvwKB.Font = VB6.FontChangeName(tvwKB.Font, vstrName)
            tvwKB.Font = VB6.FontChangeSize(tvwKB.Font, vintSize)
            tvwKB.Font = VB6.FontChangeBold(tvwKB.Font, blnBold)
            tvwKB.Font = VB6.FontChangeItalic(tvwKB.Font, blnItalic)

        Catch ex As Exception
            Err.Raise(Err.Number, "KB Tree Property Page - ChangeFont ", ex.Message)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Hides the tree while clearing it; TreeLoad then clears and rebuilds it again from the
    ''' globals.
    ''' </summary>
    Private Sub cboSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try

            tvwKB.Visible = False

            tvwKB.Nodes.Clear()
            tvwKB.Visible = True
            TreeLoad()

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_TREE_BASED_ON_CATS) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Critical, "KB_Tree - cboSelect_Click ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' TreeLoad reads gckbKBs, gintKBs and gstrKBPref, so it comes after the three loaders.
    ''' gboolIconsPref chooses the image list here, but subKBCatLoad sets it again inside TreeLoad,
    ''' and that later value decides whether new book and heading nodes get image indexes.
    ''' </summary>
    Public Sub InitialLoad()
        '************************************************************************************************
        '* Procedure Name : InitialLoad
        '* Called by : cboSelect_Click, Project, cboSelect_Click
        '* Date Created : 06/01/1999
        '* Purpose : Checks the Preferences File for the toolbar display settings and
        '*           Loads the icons for the treeview according to them.
        '************************************************************************************************

        Try

            'Initiates the data file and preference file and loads the key arrays with data acro-pathkey
            'Loads the images to be displayed for the treeview
            Call subLoadGlobals()

            'Initiates the tree for the first time
            Call subLoadKBData()

            'Checks For the preference settings for the toolbar and
            'loads the icons for the treeview
            Call subPreferenceLoad()

            If gboolIconsPref = True Then
                tvwKB.ImageList = ilsimages
            Else
                tvwKB.ImageList = Nothing
            End If

            TreeLoad()

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_INITIAL_LOAD) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Critical, "KB_Tree - InitialLoad ")
            Exit Sub

        End Try

    End Sub

    ' For Including the OCX in other applications
    Public Sub AssignImages(ByVal blnImage As Boolean)
        ' With True the image list is attached and the whole tree reloaded through InitialLoad, so
        ' new nodes receive indexes under the current preference; with False only the list is
        ' detached, and nodes keep their index values with no images to show.
        Try
            If blnImage = True Then
                Me.tvwKB.ImageList = ilsimages
                InitialLoad()
            Else
                Me.tvwKB.ImageList = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::AssignImages")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree in a fixed order: subKBCatLoad adds a root per bookset not listed in the
    ''' preferences, categoryload adds category children, and subLoadBooks adds books into those
    ''' category nodes by child index, so the categories must exist first. The tree is hidden while
    ''' it is cleared and the roots are added, and shown again before categories and books follow.
    ''' </summary>
    Private Sub TreeLoad()

        Try

            Dim i As Short
            Dim j As Short

            tvwKB.Visible = False

            tvwKB.Nodes.Clear()

            subKBCatLoad()
            tvwKB.Visible = True

            categoryload()
            subLoadBooks()

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_CONTENTS_INTO_TREE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Critical, "KB_Tree - TreeLoad ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Adds category nodes under each bookset root. bCheckCategoryinKBBookCategories gives True
    ''' only for a bookset whose KB_BookCategories.xml loads with a root element that has no child
    ''' nodes; such booksets are skipped, and so are booksets named in gstrKBPref. A missing or
    ''' unreadable file gives False, so that bookset still gets its categories from gckbKBs.
    ''' </summary>
    Private Sub categoryload()

        Dim mdbpresent As Boolean
        Dim i As Integer
        Dim j As Integer
        Try


            ' i and j start at 0 by default; bookset i is paired with tree root i.
            While i < gintKBs 'Loop for each bookset

                mdbpresent = bCheckCategoryinKBBookCategories(gstrKBServer & "Docs\" & gckbKBs(i).Name & "\KB_BookCategories.xml")


                If mdbpresent = False Then

                    'Check wheather the categories are used in the Preference file
                    j = InStr(1, gstrKBPref, "<" & gckbKBs(i).Name & ">", CompareMethod.Text)


                    ' The name is searched as "<Name>" without regard to case, so a preference
                    ' string containing "<sales>" hides a bookset named "Sales".
                    If (j = 0) Then

                        subaddcategories(i)

                    End If


                End If

                i = i + 1

            End While

        Catch ex As Exception


            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::categoryload")

        End Try

    End Sub

    ''' <summary>
    ''' Adds a bookset's category children in a fixed order: "All" first, then categories 1 to
    ''' totalcategories as stored, with "Other Category" held back and put last. Categories A, Other
    ''' Category, B give All, A, B, Other Category. The My Favorites bookset gets only "All". Image
    ''' 3 is the closed folder that tvwKB_AfterExpand swaps to 4.
    ''' </summary>
    Private Sub subaddcategories(ByVal booksetno As Integer)

        Dim i As Integer
        Dim tnode As System.Windows.Forms.TreeNode
        Dim arrCategories() As CCatinfo
        Dim totalcategories As Integer
        Dim boolOrphan As Boolean = False

        Try

            arrCategories = gckbKBs(booksetno).Categories

            totalcategories = gckbKBs(booksetno).totalcategories

            ' Added before any category, so when the root has no other children "All" is child 0,
            ' where both book loaders put their full book lists.
            tnode = tvwKB.Nodes.Item(booksetno).Nodes.Add("")

            With tnode

                .Text = "All"
                .ImageIndex = 3
                .SelectedImageIndex = 3

            End With

            If gckbKBs(booksetno).Name <> "My Favorites" Then

                ' Category arrays are 1-based, so index 0 is never read.
                For i = 1 To totalcategories 'Loop for each category in the bookset
                    If arrCategories(i).categoryname = "Other Category" Then
                        boolOrphan = True
                    Else
                        tnode = tvwKB.Nodes.Item(booksetno).Nodes.Add("")

                        With tnode

                            .Text = arrCategories(i).categoryname
                            .ImageIndex = 3
                            .SelectedImageIndex = 3

                        End With
                    End If

                Next i
            End If

            ' The held-back "Other Category" goes last, after every named category.
            If boolOrphan Then
                tnode = tvwKB.Nodes.Item(booksetno).Nodes.Add("")

                With tnode
                    .Text = "Other Category"
                    .ImageIndex = 3
                    .SelectedImageIndex = 3
                End With
            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::subaddcategories")

        End Try

    End Sub

    ''' <summary>
    ''' Adds a root through subGetProductNode for each bookset whose "&lt;Name&gt;" does not appear
    ''' in gstrKBPref. gboolIconsPref is taken from CContent.HideIcons as it stands, and later
    ''' decides in the book and heading loaders whether nodes get image indexes. The loop runs from
    ''' 0 to gintKBs - 1, so bookset indexes are 0-based.
    ''' </summary>
    Private Sub subKBCatLoad()

        Dim iProducts As Short
        Dim iLoop As Short
        Dim intLoc As Short

        Try

            Dim objClsConfig As New KB_Utilities.CContent
            Dim objconfig As KB_Utilities.CLoadConfig

            gboolIconsPref = objClsConfig.HideIcons

            For iLoop = 0 To gintKBs - 1

                'Get a list of the Products in the Prefences file
                intLoc = InStr(1, gstrKBPref, "<" & gckbKBs(iLoop).Name & ">", CompareMethod.Text)

                If intLoc = 0 Then
                    subGetProductNode(iLoop, tvwKB)
                End If 'End if for check of Favorites in Contents

            Next iLoop

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_KB_CATS_INTO_TREE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Critical, "KB_Tree - subKBCatLoad ")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Adds book nodes for each bookset not hidden in gstrKBPref, using subAddMercuryBookNodes when
    ''' the bookset's checkmercury is True and subAddGeminiBookNodes otherwise. Both use the bookset
    ''' index as the root index; iLoop counts only the booksets handled, starting at 1, and travels
    ''' as intTreeCount. ReloadFavorites lowers gintKBs to 1 around a call so only bookset 0 is
    ''' processed.
    ''' </summary>
    Private Sub subLoadBooks()

        Try

            Dim i As Short
            Dim intLoc As Short
            Dim iLoop As Integer

            i = 0
            iLoop = 1

            While (i < gintKBs)

                'Get a list of the Products in the Prefences file
                intLoc = InStr(1, gstrKBPref, "<" & gckbKBs(i).Name & ">", CompareMethod.Text)

                If intLoc = 0 Then

                    If gckbKBs(i).checkmercury Then

                        subAddMercuryBookNodes(i, tvwKB, iLoop)

                    Else

                        subAddGeminiBookNodes(i, tvwKB, iLoop)

                    End If

                    iLoop = iLoop + 1

                End If 'End if for check of Favorites in Contents

                i = i + 1

            End While

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::SubLoadBooks")

        End Try

    End Sub

    ''' <summary>
    ''' Fills a bookset's category nodes category by category. Pass 1 fills child 0 ("All") with
    ''' every acronym from CRepositoryStructure.GetAllBookAcros, or, for My Favorites, with category
    ''' 1's acronyms and then stops. Pass n after that fills child n - 1 with category n - 1's
    ''' acronyms: with two categories, passes 1, 2 and 3 fill children 0, 1 and 2. A bookset with no
    ''' categories never enters the loop and gets no books.
    ''' </summary>
    Private Sub subAddMercuryBookNodes(ByVal vintProduct As Short, _
                                        ByRef rtvTree As Windows.Forms.TreeView, _
                                        ByVal intTreeCount As Integer)

        Dim i As Integer
        Dim intCount As Integer
        Dim intBookCount As Integer
        Dim intkcount As Short
        Dim intfcategory As Integer
        Dim intBookSetinfo As Integer
        Dim clsReposStr As KB_Utilities.CRepositoryStructure
        Dim strbookacro() As String

        Dim strBookName As String
        Dim arrBooks() As cBook
        Dim arrCategories() As CCatinfo
        Dim strBookFullkey As String
        Dim strTempBooksetName As String
        Dim strFullLink As String
        Dim strBookFullLocationkey As String
        Dim strBookSetName As String
        Dim intTotalBooks As Short
        Dim intTotalCategories As Integer

        Dim tempnode As System.Windows.Forms.TreeNode

        Try

            intCount = 0
            strBookSetName = gckbKBs(vintProduct).Name
            intTotalBooks = gckbKBs(vintProduct).NumOfBooks
            ' Every book key written here starts with "<KB>", the prefix the menu and selection
            ' handlers test.
            gstrLinkType = "<KB>"

            arrBooks = gckbKBs(vintProduct).Books
            arrCategories = gckbKBs(vintProduct).Categories

            intTotalCategories = gckbKBs(vintProduct).totalcategories

            clsReposStr = New KB_Utilities.CRepositoryStructure

            intfcategory = 1

            intBookSetinfo = 1

            Do While intfcategory <= intTotalCategories

                If intBookSetinfo = 1 Then
                    If InStr(strBookSetName, "My Favorites", CompareMethod.Text) = 0 Then
                        strbookacro = clsReposStr.GetAllBookAcros(strBookSetName)
                        intBookCount = strbookacro.Length
                      
                    Else
                        strbookacro = arrCategories(intfcategory).bookacros
                        intBookCount = arrCategories(intfcategory).totbookacros
                        
                    End If
                Else
                    strbookacro = arrCategories(intfcategory).bookacros
                    intBookCount = arrCategories(intfcategory).totbookacros
                End If

                ' Each acronym is looked up in the 1-based book array; intkcount starts at 1, so
                ' an acronym with no matching book is shown as book 1.
                For i = 0 To intBookCount - 1

                    intkcount = 1

                    For intCount = 1 To intTotalBooks

                        If strbookacro(i) = arrBooks(intCount).Acro Then
                            intkcount = intCount
                            Exit For
                        End If

                    Next

                    strBookName = arrBooks(intkcount).Name
                    ' The bookset and acronym form the key's left part, e.g. "Sales@kb@GD" for
                    ' bookset Sales and acronym GD.
                    strBookFullkey = strBookSetName & "@kb@" & arrBooks(intkcount).Acro

                    ' With a known file type the location is built here, e.g.
                    ' "<-KB->Sales\Guide\toc.xml</KB/>xml", leaving out the bookset folder for My
                    ' Favorites and any empty folder or file part; without one, GetTreeKey reads
                    ' the type from the book's own XML file.
                    If Len(arrBooks(intkcount).FileType) > 0 Then

                        strBookFullLocationkey = "<-KB->"

                        If Len(gckbKBs(vintProduct).Name) > 0 Then
                            If InStr(1, gckbKBs(vintProduct).Name, "My Favorites", CompareMethod.Text) = 0 Then

                                strBookFullLocationkey = strBookFullLocationkey & gckbKBs(vintProduct).Name & "\"

                            End If
                        End If

                        If Len(arrBooks(intkcount).Folder) > 0 Then
                            strBookFullLocationkey = strBookFullLocationkey & arrBooks(intkcount).Folder & "\"

                        End If

                        If Len(arrBooks(intkcount).File) > 0 Then
                            strBookFullLocationkey = strBookFullLocationkey & arrBooks(intkcount).File

                        End If

                        strBookFullLocationkey = strBookFullLocationkey & "</KB/>" & arrBooks(intkcount).FileType
                    Else
                        strBookFullLocationkey = GetTreeKey(gckbKBs(vintProduct).Name, arrBooks(intkcount).Folder, arrBooks(intkcount).File)
                    End If


                    ' Books go under child intBookSetinfo - 1 of root vintProduct; the root index
                    ' is the bookset index.
                    tempnode = rtvTree.Nodes.Item(vintProduct).
                    Nodes.Item(intBookSetinfo - 1).Nodes.Add(" ")


                    With tempnode

                        ' The complete Tag joins type, key and location, e.g.
                        ' "<KB>Sales@kb@GD<-KB->Sales\Guide\toc.xml</KB/>xml"; the context menu
                        ' reads its last four characters as the file type.
                        .Tag = gstrLinkType + strBookFullkey + strBookFullLocationkey
                        .Text = strBookName


                        ' Image 13 marks pdf books, 14 doc books and 3 everything else; with icons
                        ' off no index is set at all.
                        If LCase(arrBooks(intkcount).FileType) = "pdf" Then

                            If gboolIconsPref = True Then

                                .ImageIndex = 13
                                .SelectedImageIndex = 13
                            End If

                        ElseIf LCase(arrBooks(intkcount).FileType) = "doc" Then

                            If gboolIconsPref = True Then

                                .ImageIndex = 14
                                .SelectedImageIndex = 14
                            End If

                        Else
                            If gboolIconsPref = True Then
                                .ImageIndex = 3
                                .SelectedImageIndex = 3
                            End If
                        End If

                    End With

                    ' For My Favorites the book's Tag is also left in gstrBook, the value
                    ' subContents uses to key top-level headings.
                    If InStr(1, strBookSetName, "My Favorites", CompareMethod.Text) > 0 Then
                        gstrBook = gstrLinkType + strBookFullkey + strBookFullLocationkey
                    End If

                    ' A book with contents gets one placeholder child so the tree shows it as
                    ' expandable. Its Tag is "<KB>" plus a path built from bookset, folder and
                    ' file, and its Text is the loading resource string, which tvwKB_BeforeExpand
                    ' compares to recognise it before loading that file in its place.
                    If arrBooks(intkcount).HasSubNodes = True Then

                        strTempBooksetName = "\"

                        If Len(gckbKBs(vintProduct).Name) > 0 Then
                            strTempBooksetName = strTempBooksetName & gckbKBs(vintProduct).Name & "\"

                        End If

                        If Len(arrBooks(intkcount).Folder) > 0 Then
                            strTempBooksetName = strTempBooksetName & arrBooks(intkcount).Folder & "\"

                        End If

                        If Len(arrBooks(intkcount).File) > 0 Then
                            strTempBooksetName = strTempBooksetName & arrBooks(intkcount).File

                        End If


                        tempnode = tempnode.Nodes.Add(" ")

                        With tempnode
                            .Tag = gstrLinkType + strTempBooksetName
                            .Text = objResource.getString("str" & gERR_LOADING_BOOKS_CONTS)
                            If gboolIconsPref = True Then
                                .ImageIndex = 1
                                .SelectedImageIndex = 1
                            End If
                        End With

                    End If

                Next


                ' My Favorites stops after the first pass, so its books appear only under child 0.
                If InStr(strBookSetName, "My Favorites", CompareMethod.Text) <> 0 Then

                    Exit Sub

                End If

                ' After pass 1 the category counter is reset to 1 so pass 2 starts with the first
                ' category; from then on both counters move together.
                intBookSetinfo = intBookSetinfo + 1

                If intBookSetinfo = 2 Then

                    intfcategory = 1

                Else

                    intfcategory = intfcategory + 1

                End If
            Loop

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::subAddMercuryBookNodes")

        End Try


    End Sub


    ''' <summary>
    ''' Places a bookset's books book by book rather than category by category. Each book gets a
    ''' node under child 0 ("All") and one under each of its categories, found by name through
    ''' findcategoryindex; an unknown name is first added to the bookset and the tree as a new
    ''' category. When KB_BookCategories.xml loads with a root that has no child nodes, books go
    ''' straight under the bookset root instead. When the root holds no text, books follow the
    ''' repository's acronym order.
    ''' </summary>
    Private Sub subAddGeminiBookNodes(ByVal vintProduct As Short, _
                                        ByRef rtvTree As Windows.Forms.TreeView, _
                                        ByVal intTreeCount As Integer)

        Try

            Dim i As Integer
            Dim j As Integer
            Dim intCount As Integer
            Dim intBookCount As Short
            Dim intkcount As Short
            Dim intfcategory As Integer
            Dim strBookName As String
            Dim strfunCategory() As String
            Dim arrBooks() As CBook
            Dim arrCategories() As CCatinfo
            Dim strBookFullkey As String
            Dim strTempBooksetName As String
            Dim strFullLink As String
            Dim strBookFullLocationkey As String
            Dim strBookSetName As String
            Dim intTotalBooks As Short
            Dim intTotalCategories As Integer
            Dim boolAssignOrphantooeachbook As Boolean
            Dim xmlDocument As System.Xml.XmlDocument
            Dim boolIsMDBFilePresent As Boolean
            Dim strLinkType As String

            Dim intCategoryBookCont As Integer
            Dim tempnode As System.Windows.Forms.TreeNode
            Dim tempnodeC As System.Windows.Forms.TreeNode
            Dim strCategoryFilePath As String
            Dim clsReposStr As KB_Utilities.CRepositoryStructure
            Dim strbookacro() As String
            Dim boolMapBooks As Boolean
            Dim strCheckDuplicate() As String

            strBookSetName = gckbKBs(vintProduct).Name
            intTotalBooks = gckbKBs(vintProduct).NumOfBooks
            gstrLinkType = "<KB>"

            arrBooks = gckbKBs(vintProduct).Books

            intTotalCategories = gckbKBs(vintProduct).totalcategories

            xmlDocument = New System.Xml.XmlDocument
            ' No external resources such as DTDs are fetched while the categories file loads.
            xmlDocument.XmlResolver = Nothing

            ' A file that cannot be loaded, or has no BookSet_Categories root, leaves the books
            ' sorted into categories.
            Try
                xmlDocument.Load(gstrKBServer & "Docs\" & gckbKBs(vintProduct).Name & _
                                   "\KB_BookCategories.xml")

                'If bookset has subproducts then set the boolean to true
                If (xmlDocument.SelectSingleNode("BookSet_Categories").HasChildNodes) Then

                    boolAssignOrphantooeachbook = False

                Else
                    boolAssignOrphantooeachbook = True

                End If

            Catch

                boolAssignOrphantooeachbook = False

            End Try


            strCategoryFilePath = gstrKBServer & "Docs\" & strBookSetName & _
                                        "\KB_BookCategories.xml"

            boolMapBooks = False

            ' CheckForMDBFile gives -1 only when the categories file loads and its root holds no
            ' text; then each loop position is mapped to the repository's acronym order.
            If CheckForMDBFile(strCategoryFilePath) = -1 Then

                clsReposStr = New KB_Utilities.CRepositoryStructure

                strbookacro = clsReposStr.GetAllBookAcros(strBookSetName)
                boolMapBooks = True
            End If

            i = 1
            ' ReDim gives indexes 0 to intTotalBooks; the array remembers the name of the book
            ' most recently placed under "All".
            ReDim strCheckDuplicate(intTotalBooks)

            Do While (i <= intTotalBooks)


                intkcount = i

                If boolMapBooks Then
                    ' strbookacro is 0-based and arrBooks 1-based: loop position i takes acronym i
                    ' - 1 and is matched against arrBooks(1) onward. With acronyms {"B", "A"},
                    ' arrBooks(1) = A and arrBooks(2) = B, position 1 shows book 2 and position 2
                    ' shows book 1.
                    For j = 1 To strbookacro.Length
                        If strbookacro(i - 1) = arrBooks(j).Acro Then
                            intkcount = j
                            Exit For

                        End If
                    Next
                End If

                strBookName = arrBooks(intkcount).Name

                strfunCategory = arrBooks(intkcount).Categories

                intCount = arrBooks(intkcount).totalcategories

                ' A book with no categories is given "Other Category", and both values are read
                ' back so the loop below sees the category it now has.
                If intCount = 0 Then

                    arrBooks(intkcount).Categories = "Other Category"

                    strfunCategory = arrBooks(intkcount).Categories
                    intCount = arrBooks(intkcount).totalcategories

                End If

                strBookFullkey = strBookSetName & "@kb@" & arrBooks(intkcount).Acro

                If Len(arrBooks(intkcount).FileType) > 0 Then

                    strBookFullLocationkey = "<-KB->"

                    If Len(gckbKBs(vintProduct).Name) > 0 Then
                        If InStr(1, gckbKBs(vintProduct).Name, "My Favorites", CompareMethod.Text) = 0 Then

                            strBookFullLocationkey = strBookFullLocationkey & gckbKBs(vintProduct).Name & "\"

                        End If
                    End If

                    If Len(arrBooks(intkcount).Folder) > 0 Then
                        strBookFullLocationkey = strBookFullLocationkey & arrBooks(intkcount).Folder & "\"

                    End If

                    If Len(arrBooks(intkcount).File) > 0 Then
                        strBookFullLocationkey = strBookFullLocationkey & arrBooks(intkcount).File

                    End If

                    strBookFullLocationkey = strBookFullLocationkey & "</KB/>" & arrBooks(intkcount).FileType
                Else
                    strBookFullLocationkey = GetTreeKey(gckbKBs(vintProduct).Name, arrBooks(intkcount).Folder, arrBooks(intkcount).File)
                End If

                ' The inner loop runs once per node to add. Without acronym mapping, even passes
                ' (0, 2, ...) place the book under "All" and odd passes under the category at
                ' intfcategory, which advances after each odd pass. For a book with two
                ' categories: pass 0 All, pass 1 first category, pass 2 skipped as already in All,
                ' pass 3 second category, then intfcategory reaches 2 and the loop ends.
                intfcategory = 0
                intCategoryBookCont = 0

                Do

                    If boolAssignOrphantooeachbook = False Then

                        If intfcategory = intCount Then
                            j = intTotalCategories    '  added for final database change

                        Else
                            ' findcategoryindex returns the 1-based category index, or Nothing for
                            ' an unknown name, which becomes 0 here.
                            j = findcategoryindex(strfunCategory(intfcategory), vintProduct)

                            ' An unknown category is appended to the bookset's categories and
                            ' added as a new child of the root, and j takes the new total as its
                            ' index.
                            If j = 0 Then

                                gckbKBs(vintProduct).Categories = strfunCategory(intfcategory)
                                tempnodeC = rtvTree.Nodes.Item(vintProduct).Nodes.Add(strfunCategory(intfcategory))
                                tempnodeC.ImageIndex = 3
                                tempnodeC.SelectedImageIndex = 3
                                j = gckbKBs(vintProduct).totalcategories
                            End If
                        End If 'End for adding categories

                        If intCategoryBookCont Mod 2 = 0 Then

                            ' Array.IndexOf finds the name only when it is the one most recently
                            ' stored, so a second "All" pass for the same book jumps to
                            ' GoFurthertoNext and adds nothing.
                            If Array.IndexOf(strCheckDuplicate, strBookName) = -1 Then

                                tempnode = rtvTree.Nodes.Item(vintProduct).
                                Nodes.Item(0).Nodes.Add(" ")

                                strCheckDuplicate(intTotalBooks - 1) = strBookName

                            Else
                                GoTo GoFurthertoNext

                            End If

                        Else

                            ' Odd passes place the book under root child j, the category index
                            ' found above.
                            tempnode = rtvTree.Nodes.Item(vintProduct).
                            Nodes.Item(j).Nodes.Add(" ")
                        End If
                    Else
                        ' With no categories in the file, the book goes straight under the bookset
                        ' root.
                        tempnode = rtvTree.Nodes.Item(vintProduct).Nodes.Add(" ")
                    End If

                    With tempnode

                        .Tag = gstrLinkType + strBookFullkey + strBookFullLocationkey
                        .Text = strBookName

                        If LCase(arrBooks(intkcount).FileType) = "pdf" Then

                            If gboolIconsPref = True Then
                                .ImageIndex = 13
                                .SelectedImageIndex = 13
                            End If

                        ElseIf LCase(arrBooks(intkcount).FileType) = "doc" Then

                            If gboolIconsPref = True Then
                                .ImageIndex = 14
                                .SelectedImageIndex = 14
                            End If

                        Else

                            If gboolIconsPref = True Then
                                .ImageIndex = 3
                                .SelectedImageIndex = 3
                            End If
                        End If

                    End With

                    If InStr(1, strBookSetName, "My Favorites", CompareMethod.Text) > 0 Then

                        gstrBook = gstrLinkType + strBookFullkey + strBookFullLocationkey

                    End If

                    ' The same placeholder as in subAddMercuryBookNodes; tvwKB_BeforeExpand
                    ' replaces it with the book's headings on first expand.
                    If arrBooks(intkcount).HasSubNodes = True Then

                        strTempBooksetName = "\"

                        If Len(gckbKBs(vintProduct).Name) > 0 Then
                            strTempBooksetName = strTempBooksetName & gckbKBs(vintProduct).Name & "\"

                        End If

                        If Len(arrBooks(intkcount).Folder) > 0 Then
                            strTempBooksetName = strTempBooksetName & arrBooks(intkcount).Folder & "\"

                        End If

                        If Len(arrBooks(intkcount).File) > 0 Then
                            strTempBooksetName = strTempBooksetName & arrBooks(intkcount).File

                        End If

                        tempnode = tempnode.Nodes.Add(" ")

                        With tempnode
                            .Tag = gstrLinkType + strTempBooksetName
                            .Text = objResource.getString("str" & gERR_LOADING_BOOKS_CONTS)
                            If gboolIconsPref = True Then
                                .ImageIndex = 1
                                .SelectedImageIndex = 1
                            End If
                        End With

                    End If


' Skipped passes still advance the counters, so the loop moves on instead of repeating the same
' pass.
GoFurthertoNext:

                    intCategoryBookCont = intCategoryBookCont + 1

                    ' Without mapping the category index moves after every second pass; with
                    ' mapping it moves by 2 every pass, so a book with one category gets only its
                    ' "All" node.
                    If boolMapBooks = False Then

                        If intCategoryBookCont Mod 2 = 0 And intCategoryBookCont > 0 Then
                            intfcategory = intfcategory + 1
                        End If

                    Else
                        intfcategory = intfcategory + 2


                    End If

                Loop While intfcategory < intCount

                i = i + 1

            Loop

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::subAddGeminiBookNodes")

        End Try

    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first category whose name equals strcategory exactly,
    ''' letter case included. No match leaves the Object result as Nothing, which a caller assigning
    ''' it to an Integer reads as 0.
    ''' </summary>
    Private Function findcategoryindex(ByVal strcategory As String, _
                                ByVal booksetno As Integer) As Object

        Dim i As Integer
        Dim intTotalCategories As Integer
        Dim arrCategories() As CCatinfo
        Try

            arrCategories = gckbKBs(booksetno).Categories

            intTotalCategories = gckbKBs(booksetno).totalcategories

            For i = 1 To intTotalCategories

                If strcategory = arrCategories(i).categoryname Then
                    findcategoryindex = i
                    Exit Function

                End If

            Next

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::findcategoryindex")


        End Try

    End Function

    ''' <summary>
    ''' Loads one book's XML contents file and hands its top-level nodes to subContents, which adds
    ''' heading nodes under objGlobalNode. A file that is missing or fails to parse is passed over
    ''' silently; tvwKB_BeforeExpand still removes the placeholder afterwards, so that book is left
    ''' with no children.
    ''' </summary>
    Public Sub subLoadBookContents(ByVal strFile As String)

        Dim allNodes As System.Xml.XmlNodeList

        Dim xml_doc As System.Xml.XmlDocument

        Try

            xml_doc = New System.Xml.XmlDocument
            xml_doc.XmlResolver = Nothing

            Try
                xml_doc.Load(strFile)
                allNodes = xml_doc.ChildNodes

                subContents(allNodes, 0)

            Catch

            End Try

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_LOADING_NODES_UNDER_BOOK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Critical, "KB_TreeView - subLoadBookContents ")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Walks the contents XML recursively in document order. Element attributes go into globals
    ''' through FormatAttributes; the text inside HName, HFile and Book_Path elements then uses
    ''' them, since an element is visited before its text child. objtreenodes(n) holds the latest
    ''' node made at level n, so a level-n heading goes under objtreenodes(n - 1) and an H1 under
    ''' objGlobalNode. After each heading the type, bookmark and FLinkValue globals are emptied so
    ''' they cannot carry over.
    ''' </summary>
    Private Sub subContents(ByRef Nodes As System.Xml.XmlNodeList, ByVal Indent As Short)

        Indent = Indent + 2
        ' Any statement that fails, such as a level with no number after the "H" or a missing
        ' parent level, is skipped and the walk goes on with the next step.
        On Error Resume Next

        Dim node As System.Xml.XmlNode
        ' Label node that represents each tag
        Dim objSearch As System.Windows.Forms.TreeNode
        Dim intLoc As Short
        Dim nodeName As String
        Dim strLocation As String
        Dim strType As String
        Dim i As Short
        Dim strFullLink As String
        Dim format_text As String
        Dim tagname As String
        Dim strTempFullLink() As String

        For Each node In Nodes

            ' For a text node Value is its text; element nodes are visited for their attributes.
            strFullLink = funReplaceCharacters(node.Value)
            ' A text node is handled by the name of the element around it, so the text of <HName>
            ' sets a heading name and the text of <HFile> a file.
            tagname = node.ParentNode.Name

            ''format attributes of an attribute pair is found:
            If node.NodeType = System.Xml.XmlNodeType.Element Then

                ' Called for its effect on the level, type, bookmark and FLinkValue globals.
                format_text = format_text & FormatAttributes(node.Attributes)
            End If

            ' A top-level heading name creates a node only when its type is "none", a heading with
            ' no file; otherwise the name is kept in gstrHeadding for the HFile text that follows.
            If StrComp(tagname, "HName") = 0 And StrComp(gstrAttrLevel, "H1") = 0 Then

                gstrHeadding = strFullLink

                ' Resizes to indexes 0 to 2, keeping slot 1 for this H1 so later H2 headings hang
                ' under it.
                ReDim Preserve objtreenodes(2)
                'Set the first level as the bookname itself instead of Headding
                If StrComp(gstrAttrType, "none") = 0 Then

                    ' The heading key reuses the book's key before "<-KB->": with gstrBook
                    ' "<KB>Sales@kb@GD<-KB->Sales\Guide\toc.xml</KB/>xml" and heading "Intro", the
                    ' Tag is "<KB>Sales@kb@GD@kb@Intro". A FLinkValue, when given, takes the
                    ' heading text's place in the key.
                    i = InStr(1, gstrBook, "<-KB->", CompareMethod.Text)
                    If i > 0 Then
                        strLocation = Strings.Left(gstrBook, i - 1)
                    Else
                        strLocation = gstrBook

                    End If

                    gstrHeaddingKey = strLocation & "@kb@"

                    If Len(gstrFLinkValue) > 0 Then
                        gstrHeaddingKey = gstrHeaddingKey & gstrFLinkValue
                    Else
                        gstrHeaddingKey = gstrHeaddingKey & gstrHeadding
                    End If

                    objSearch = objGlobalNode.Nodes.Add("")

                    With objSearch
                        .Tag = gstrHeaddingKey
                        .Text = gstrHeadding
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = 5
                        End If

                        If gboolIconsPref = True Then
                            .SelectedImageIndex = 5
                        End If

                    End With


                    objtreenodes(1) = objSearch

                    gstrAttrType = ""
                    gstrBookmark = ""
                    gstrFLinkValue = ""

                End If

            ElseIf StrComp(tagname, "HFile") = 0 And StrComp(gstrAttrLevel, "H1") = 0 Then

                ' A top-level heading with a file takes its name from the preceding HName text, so
                ' HName must come before HFile within an entry.
                i = InStr(1, gstrBook, "<-KB->", CompareMethod.Text)
                If i > 0 Then
                    strLocation = Strings.Left(gstrBook, i - 1)
                Else
                    strLocation = gstrBook

                End If


                gstrHeaddingKey = strLocation & "@kb@"

                If Len(gstrFLinkValue) > 0 Then
                    gstrHeaddingKey = gstrHeaddingKey & gstrFLinkValue
                Else
                    gstrHeaddingKey = gstrHeaddingKey & gstrHeadding
                End If


                '11/15/2000
                ' -- for favorites Cat - add the book location
                If InStr(1, gstrHeaddingKey, "My Favorites", CompareMethod.Text) > 0 Then

                    ' Favourite headings take the file link as given; others put the Book_Path
                    ' value in front. With gstrBookPath "Guide\", file "intro.htm", no bookmark
                    ' and type "htm", a non-favourite Tag becomes
                    ' "<KB>Sales@kb@GD@kb@Intro<-KB->Guide\intro.htm</KB/>htm".
                    strTempFullLink = New String() {gstrHeaddingKey, "<-KB->", strFullLink, _
                                                    gstrBookmark, "</KB/>", gstrAttrType}
                    '
                    gstrHeaddingKey = String.Concat(strTempFullLink)

                Else

                    strTempFullLink = New String() {gstrHeaddingKey, "<-KB->", gstrBookPath, _
                                                    strFullLink, gstrBookmark, "</KB/>", gstrAttrType}

                    gstrHeaddingKey = String.Concat(strTempFullLink)

                End If

                objSearch = objGlobalNode.Nodes.Add("")

                With objSearch

                    .Tag = gstrHeaddingKey
                    .Text = gstrHeadding
                    ' Links ending ".doc" get the document image 14 and no selected image; others
                    ' get 5 for both.
                    If LCase(Strings.Right(strFullLink, 4)) = ".doc" Then
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = 14
                        End If
                    Else
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = 5
                        End If

                        If gboolIconsPref = True Then
                            .SelectedImageIndex = 5
                        End If

                    End If

                End With

                ' As for a top-level heading name, the level array is cut back to three slots,
                ' dropping deeper levels left from the previous H1.
                ReDim Preserve objtreenodes(2)

                objtreenodes(1) = objSearch

                gstrAttrType = ""
                gstrBookmark = ""
                gstrFLinkValue = ""
                
                '*******************************************************************************
            ElseIf StrComp(tagname, "HName") = 0 Then

                gstrHeadding = strFullLink

                ' The level number is read after the "H": "H3" gives 3. The array grows so slot i
                ' exists, and the new heading hangs under objtreenodes(i - 1), the latest H2 in
                ' that example.
                i = CShort(Strings.Right(gstrAttrLevel, Len(gstrAttrLevel) - 1))

                If i + 1 > UBound(objtreenodes) Then

                    ReDim Preserve objtreenodes(i + 1)

                End If

                'Set the first level as the bookname itself instead of Headding
                If StrComp(gstrAttrType, "none") = 0 Then

                    ' As at top level, only a "none" heading makes a node here; its key reuses the
                    ' parent heading's key before "<-KB->".
                    intLoc = InStr(1, objtreenodes(i - 1).Tag, "<-KB->", CompareMethod.Text)
                    If intLoc > 0 Then
                        strLocation = Strings.Left(objtreenodes(i - 1).Tag, intLoc - 1)
                    Else
                        strLocation = objtreenodes(i - 1).Tag

                    End If

                    gstrHeaddingKey = strLocation & "@kb@"

                    If Len(gstrFLinkValue) > 0 Then
                        gstrHeaddingKey = gstrHeaddingKey & gstrFLinkValue
                    Else
                        gstrHeaddingKey = gstrHeaddingKey & gstrHeadding
                    End If

                    objSearch = objtreenodes(i - 1).Nodes.Add("")

                    With objSearch

                        .Tag = gstrHeaddingKey
                        .Text = gstrHeadding

                        ' Once i is known, any level other than H2 to H4 is stored back as "H4",
                        ' so text read before the next level attribute is treated as level 4.
                        If StrComp(gstrAttrLevel, "H2") = 0 Or StrComp(gstrAttrLevel, "H3") = 0 Or StrComp(gstrAttrLevel, "H4") = 0 Then

                        Else
                            gstrAttrLevel = "H4"
                        End If

                        ' Images follow the level: H2 gets 6, H3 7, H4 8.
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = i + 4
                        End If

                        If gboolIconsPref = True Then
                            .SelectedImageIndex = i + 4
                        End If
                    End With

                    objtreenodes(i) = objSearch

                    gstrAttrType = ""
                    gstrBookmark = ""
                    gstrFLinkValue = ""

                End If
                '*******************************************************************************
            ElseIf StrComp(tagname, "HFile") = 0 Then
                ' A deeper heading with a file builds its key from the parent heading's key plus
                ' gstrBookPath, the file, bookmark and type, the same shape as a top-level file
                ' heading.
                i = CShort(Strings.Right(gstrAttrLevel, Len(gstrAttrLevel) - 1))
                intLoc = InStr(1, objtreenodes(i - 1).Tag, "<-KB->", CompareMethod.Text)

                If intLoc > 0 Then

                    strLocation = Strings.Left(objtreenodes(i - 1).Tag, intLoc - 1)

                Else
                    strLocation = objtreenodes(i - 1).Tag

                End If

                gstrHeaddingKey = strLocation & "@kb@"

                If Len(gstrFLinkValue) > 0 Then
                    gstrHeaddingKey = gstrHeaddingKey & gstrFLinkValue
                Else
                    gstrHeaddingKey = gstrHeaddingKey & gstrHeadding

                End If

                strTempFullLink = New String() {gstrHeaddingKey, "<-KB->", gstrBookPath, strFullLink, _
                         gstrBookmark, "</KB/>", gstrAttrType}

                gstrHeaddingKey = String.Concat(strTempFullLink)

                objSearch = objtreenodes(i - 1).Nodes.Add("")

                With objSearch

                    .Tag = gstrHeaddingKey
                    .Text = gstrHeadding

                    If StrComp(gstrAttrLevel, "H2") = 0 Or StrComp(gstrAttrLevel, "H3") = 0 Or StrComp(gstrAttrLevel, "H4") = 0 Then

                    Else
                        gstrAttrLevel = "H4"
                    End If


                    If LCase(Strings.Right(strFullLink, 4)) = ".doc" Then
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = 14
                        End If
                    Else
                        If gboolIconsPref = True Then
                            'set plus sign
                            .ImageIndex = i + 4
                        End If

                        If gboolIconsPref = True Then
                            .SelectedImageIndex = i + 4
                        End If
                    End If


                End With

                objtreenodes(i) = objSearch

                gstrAttrType = ""
                gstrBookmark = ""
                gstrFLinkValue = ""

            ElseIf StrComp(tagname, "Book_Path") = 0 Then

                ' Book_Path prefixes every later HFile link in the walk, so it must come before
                ' the headings it applies to.
                gstrBookPath = strFullLink & "\"

            End If

            ' Children are walked after the node itself, so an element's attributes are set before
            ' its text is read.
            If node.HasChildNodes Then

                subContents(node.ChildNodes, Indent)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Copies the level, type, BookMark and FLinkValue attributes, matched by exact name, into the
    ''' globals subContents reads; any other attribute is ignored. Values pass through
    ''' funReplaceCharacters first. Errors are raised again to the caller through Err.Raise.
    ''' </summary>
    Private Function FormatAttributes(ByRef xml_namedNodeMap As System.Xml.XmlNamedNodeMap) As String

        Dim i As Integer
        Dim formatted_str As String
        Dim str_value As String
        Dim currAttr As System.Xml.XmlAttribute

        Try

            For i = 0 To xml_namedNodeMap.Count - 1

                currAttr = xml_namedNodeMap.Item(i)

                str_value = funReplaceCharacters(currAttr.Value)

                If StrComp(currAttr.Name, "level") = 0 Then
                    gstrAttrLevel = str_value
                ElseIf StrComp(currAttr.Name, "type") = 0 Then
                    gstrAttrType = str_value
                ElseIf StrComp(currAttr.Name, "BookMark") = 0 Then
                    gstrBookmark = str_value

                ElseIf StrComp(currAttr.Name, "FLinkValue") = 0 Then
                    gstrFLinkValue = str_value

                End If

            Next i

            FormatAttributes = formatted_str

        Catch ex As Exception

            Err.Raise(Err.Number, "KB_TreeView::FormatAttributes", ex.Message)
            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the favourites books unless "My Favorites" appears, in any case, in
    ''' CContent.HideKB; a HideKB of Nothing also skips the rebuild. It works on bookset 0 and tree
    ''' root 0: the root's first child goes to DeleteChildNodes, or an "Other Category" child is
    ''' added when the root has none. gintKBs is lowered to 1 around subLoadBooks, after
    ''' subLoadKBTOC(0), so only bookset 0 is reloaded, and restored afterwards.
    ''' </summary>
    Public Sub ReloadFavorites()

        Dim blnFavClicked As Boolean
        Dim varHideInContents As Collection
        Dim objconfig As KB_Utilities.CContent
        Dim telFavoriteNode As System.Windows.Forms.TreeNode
        Dim sintKBs As Short
        Dim i As Integer

        Try

            objconfig = New KB_Utilities.CContent

            varHideInContents = objconfig.HideKB
            blnFavClicked = True

            If Not varHideInContents Is Nothing Then
                For i = 1 To varHideInContents.Count
                    If StrComp(varHideInContents.Item(i), "My Favorites", CompareMethod.Text) = 0 Then
                        blnFavClicked = False
                        Exit For
                    End If
                Next i
            Else
                blnFavClicked = False
            End If

            If blnFavClicked = True Then

                If tvwKB.Nodes(0).GetNodeCount(False) > 0 Then

                    telFavoriteNode = tvwKB.Nodes(0).Nodes.Item(0)
                    DeleteChildNodes(telFavoriteNode, tvwKB)

                Else

                    ' A root with no children gets one here, so subLoadBooks has a child 0 to
                    ' place books under.
                    tvwKB.Nodes(0).Nodes.Add("Other Category")
                    tvwKB.Nodes(0).Nodes.Item(0).ImageIndex = 3
                    tvwKB.Nodes(0).Nodes.Item(0).SelectedImageIndex = 3

                End If

                sintKBs = gintKBs

                gintKBs = 1
                ' gstrBookPath is emptied so no Book_Path from an earlier contents load is carried
                ' into the reload.
                gstrBookPath = vbNullString
                gckbKBs(0).subLoadKBTOC(0)

                subLoadBooks()

                gintKBs = sintKBs

                telFavoriteNode = Nothing

            End If

        Catch ex As Exception

            Err.Raise(Err.Number, "KB_Tree - KB_TreeView::ReloadFavorites", ex.Message)
            Exit Sub

        End Try
    End Sub

    Public Function ExpandTree(ByVal vstrFullLink As String, ByVal vbHelp As Boolean, Optional ByVal bFavIncontents As Boolean = False) As Boolean

        Dim i As Integer
        Dim j As Short
        Dim k As Short
        Dim objNode As System.Windows.Forms.TreeNode
        Dim sobjectNode As System.Windows.Forms.TreeNode
        Dim ssubobjectNode As System.Windows.Forms.TreeNode
        Dim strcategory As String
        Dim strtempBookmark As String
        Dim strBookname As String
        Dim strBookMarkText As String
        Dim strcategory1 As String
        Dim sintch As Short
        Dim strPath As String
        Dim strkey As String
        Dim strtempfulllink As String
        Dim blnNodeFound As Boolean
        Dim strNewFullLink As String
        Dim clsFav As KB_Utilities.CFavOCXRepository
        Dim strFullLink As String
        Dim strFullLocLink As String
        Dim strFullFileLink As String
        Dim strdoubleconfirm As String
        Dim strTempFullLocLink As String
        Dim strCategoryFilePath As String

        Try

            ' gbExpandTree stays True while this method runs; tvwKB_AfterExpand checks it on every
            ' expand done here.
            gbExpandTree = True


            clsFav = New KB_Utilities.CFavOCXRepository

            ' Acronyms in the link are turned back into bookset names, the reverse of what
            ' mnuCopy_Click puts on the clipboard.
            vstrFullLink = clsFav.checkAndReplaceAcroWithBookSet(vstrFullLink)

            strFullLocLink = Strings.Left(vstrFullLink, 3)
            ' A link starting "ftw", in any letter case, loses its first four characters: the
            ' prefix and the character after it.
            If LCase(strFullLocLink) = "ftw" Then vstrFullLink = Strings.Right(vstrFullLink, Len(vstrFullLink) - 4)

            strFullLocLink = vstrFullLink
            strTempFullLocLink = clsFav.GetCompleteFilePath(strFullLocLink)
            ' More than one "@kb@" means the link goes past the book, so a bookmark text and a
            ' file path for the full link are worked out.
            sintch = CountStrings(vstrFullLink, "@kb@")

            If sintch > 1 Then

                strBookMarkText = DynHelpCur(vstrFullLink, sintch)
                strFullFileLink = clsFav.GetCompleteFilePath(vstrFullLink)

            End If

            ' When both paths name the same file the bookmark is added after "#", unless a "#"
            ' already follows the last "/": "c:/kb/a.htm" with bookmark "x" becomes
            ' "c:/kb/a.htm#x", while "c:/kb/a.htm#y" is kept. A path with no "/" has
            ' LastIndexOf("/") of -1, so any "#" in it is kept.
            If strFullFileLink = strTempFullLocLink Then

                If strTempFullLocLink.LastIndexOf("#") = -1 Then

                    strdoubleconfirm = strTempFullLocLink & "#" & strBookMarkText

                Else

                    If strTempFullLocLink.LastIndexOf("#") < strTempFullLocLink.LastIndexOf("/") Then

                        strdoubleconfirm = strTempFullLocLink & "#" & strBookMarkText

                    Else

                        strdoubleconfirm = strTempFullLocLink

                    End If

                End If

            Else

                strdoubleconfirm = strTempFullLocLink

            End If

            blnNodeFound = False


            If strFullFileLink <> strTempFullLocLink Then

                vstrFullLink = strFullLocLink

            End If

            strNewFullLink = vstrFullLink

            ' Collapsing first leaves only the branch leading to the link open.
            tvwKB.CollapseAll()

            j = 0

            k = j

            objNode = tvwKB.Nodes(k)
            strcategory1 = tvwKB.Nodes(k).Text

            If blnNodeFound Then

                strcategory1 = tvwKB.Nodes(k).Text
                strtempfulllink = strcategory1 & "@kb@" & vstrFullLink
                strNewFullLink = strtempfulllink

            Else

                strtempfulllink = vstrFullLink
                strNewFullLink = vstrFullLink

            End If

            ' funGetLeftFullLink gives the next segment of the link, here the bookset name, which
            ' is compared with each root's text.
            strkey = funGetLeftFullLink(strtempfulllink)
            strcategory1 = strkey

            strPath = gstrKBServer & "Docs\"

            While k < tvwKB.Nodes.Count

                If strcategory1 = tvwKB.Nodes(k).Text Then

                    objNode = tvwKB.Nodes(k)

                    strkey = funGetLeftFullLink(strtempfulllink)

                    ' searchincategories picks the category child for the key; selecting it with
                    ' gboolflag set neither records nor highlights it.
                    i = searchincategories(gckbKBs(k), strkey)

                    objNode = tvwKB.Nodes(k).Nodes(i)
                    gboolflag = True
                    tvwKB.SelectedNode = objNode
                    gboolflag = False

                    strBookname = getbookname(strkey, k)

                    strCategoryFilePath = strPath & strcategory1 & "\KB_BookCategories.xml"

                    ' When the categories file has a text-free root, the search for the book name
                    ' starts at the category node itself and runs along its siblings; otherwise it
                    ' runs through the category's children. Expanding the matched book loads its
                    ' headings through tvwKB_BeforeExpand, so the walk below finds them.
                    If CheckForMDBFile(strCategoryFilePath) = -1 Then

                        sobjectNode = objNode    ' added for final database change

                    Else

                        sobjectNode = objNode.FirstNode

                    End If

                    While objNode.GetNodeCount(False) <> 0

                        If strBookname = sobjectNode.Text Then

                            objNode = sobjectNode

                            objNode.Expand()

                            blnNodeFound = True

                            Exit While

                        End If

                        sobjectNode = sobjectNode.NextNode

                        If sobjectNode Is Nothing Then Exit While

                    End While

                End If

                k = k + 1

                If blnNodeFound Then

                    Exit While

                End If

            End While

            Dim strTempBookkeyword As String

            ' The loop ends only when strtempfulllink is empty, so each funGetLeftFullLink call
            ' must shorten it; each segment is matched against the children's keys, and a match
            ' moves one level down.
            While strtempfulllink <> vbNullString

                strtempBookmark = funGetLeftFullLink(strtempfulllink)

                sobjectNode = objNode.FirstNode

                While objNode.GetNodeCount(False) <> 0

                    'check wheather this is the last
                    strTempBookkeyword = getacrosforlinks(sobjectNode.Tag)

                    objNode.Expand()

                    If strtempBookmark = strTempBookkeyword Then
                        objNode = sobjectNode
                        Exit While
                    End If
                    sobjectNode = sobjectNode.NextNode

                End While

            End While

            ' The last node reached is marked only when its full link equals the requested link;
            ' otherwise the page is still shown but no node is highlighted.
            If strNewFullLink = funGetFullLink(objNode.Tag) Then

                tvwKB.SelectedNode = objNode
                objNode.BackColor = System.Drawing.Color.LightGray
                gsnode = objNode

            End If

            ' The flag is cleared before the event, so expands started by the host's handler are
            ' not treated as part of this walk.
            gbExpandTree = False

            RaiseEvent navigatepage(strdoubleconfirm, Nothing)

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Popup and Click share one action, opening the help page.
    ''' </summary>
    Public Sub mnuHelp_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelp.Popup

        mnuHelp_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Opens the help page for navigating contents, found through the link
    ''' "KBT@kb@KB_Help@kb@Navigating Content". Any bookmark is cut off by its length before the
    ''' file check; when the file is missing the troubleshooting page is raised instead, without a
    ''' check of its own. Nothing happens while the server path is empty.
    ''' </summary>
    Public Sub mnuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelp.Click
        Try

            If gstrKBServer = vbNullString Then Exit Sub

            Dim clsFav As KB_Utilities.CFavOCXRepository
            Dim strFileLocation As String
            Dim strBookmark As String
            Dim clsWeb As cWebInfo
            Dim strErrorFile As String

            clsFav = New KB_Utilities.CFavOCXRepository

            strFileLocation = clsFav.GetCompleteFilePath("KBT@kb@KB_Help@kb@Navigating Content")

            If Len(strFileLocation) Then

                strBookmark = funReturnBookmark(strFileLocation)
                strFileLocation = Strings.Left(strFileLocation, Len(strFileLocation) - Len(strBookmark))
            End If

            clsWeb = New cWebInfo

            If clsWeb.CheckFileExists(strFileLocation) Then

                RaiseEvent navigatepage(strFileLocation, Nothing)

            Else

                strErrorFile = clsFav.GetCompleteFilePath("KBT@kb@KB_Help@kb@Troubleshooting@kb@Bookset Content Cannot be Found")

                RaiseEvent navigatepage(strErrorFile, Nothing)

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, System.Reflection.MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Popup and Click both copy the selected node's link.
    ''' </summary>
    Public Sub mnuCopy_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopy.Popup

        mnuCopy_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Puts the selected node's full link on the clipboard, with bookset names replaced by
    ''' acronyms. ExpandTree and ShowInContents turn acronyms back into names, so a pasted link can
    ''' be followed again.
    ''' </summary>
    Public Sub mnuCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopy.Click
        Dim strFullLink As String
        Dim dataObj As New System.Windows.Forms.DataObject
        Dim cKbContRepositories As KB_Utilities.CKBContentRepositories

        Try

            strFullLink = funGetFullLink(tvwKB.SelectedNode.Tag)

            cKbContRepositories = New KB_Utilities.CKBContentRepositories
            strFullLink = cKbContRepositories.replaceWithAcro(strFullLink)

            ' SetData with one argument stores the string under its own type's format.
            dataObj.SetData(strFullLink)
            Windows.Forms.Clipboard.SetDataObject(dataObj)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_Treeview::mnucopy_click")
        End Try

    End Sub

    ''' <summary>
    ''' Popup and Click both add the selected node to favourites.
    ''' </summary>
    Public Sub mnuFavorites_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFavorites.Popup

        mnuFavorites_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Saves the selected node's full link through CFavOCXRepository.AddNodeToFav, tells listeners,
    ''' then rebuilds the favourites branch so the new entry shows at once.
    ''' </summary>
    Public Sub mnuFavorites_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFavorites.Click

        Try

            Dim strFullLink As String
            Dim clsFavRepository As KB_Utilities.CFavOCXRepository
            Dim cKbContRepositories As KB_Utilities.CKBContentRepositories

            clsFavRepository = New KB_Utilities.CFavOCXRepository
            cKbContRepositories = New KB_Utilities.CKBContentRepositories

            If Not clsFavRepository Is Nothing Then

                strFullLink = funGetFullLink((tvwKB.SelectedNode.Tag))

                clsFavRepository.AddNodeToFav(strFullLink)

                RaiseEvent evtNewKBLinkAddedToFavorites(Me, Nothing)

            End If

            ReloadFavorites()

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::mnuFavorites_Click")

        End Try
    End Sub

    ''' <summary>
    ''' Popup and Click both print the current node.
    ''' </summary>
    Public Sub mnuPrint_CurrentNode_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_CurrentNode.Popup

        mnuPrint_CurrentNode_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Prints the selected node through CKBPrint.callPrintPage only when IsDefaulPrinter reports a
    ''' default printer; otherwise nothing happens and no message is shown.
    ''' </summary>
    Public Sub mnuPrint_CurrentNode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_CurrentNode.Click

        Dim clsPrint As CKBPrint

        clsPrint = New CKBPrint

        Try

            'call the print function with the current node to print this node and its subnodes

            'Check for the presence of the default printer

            If clsPrint.IsDefaulPrinter Then

                clsPrint.callPrintPage((tvwKB.SelectedNode))

            End If

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_ERROR_PRINTING_CUR_NODE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - mnuPrint_CurrentNode_Click")
            Exit Sub

        End Try

    End Sub

    Public Sub mnuPrint_CompleteSection_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_CompleteSection.Popup

        mnuPrint_CompleteSection_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Prints from the selected node through callPrintSection with False, only when a default
    ''' printer exists; the right-click handler turns this item off for books directly under a
    ''' category.
    ''' </summary>
    Public Sub mnuPrint_CompleteSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_CompleteSection.Click

        Dim clsPrint As CKBPrint
        Dim objSelectedNode As System.Windows.Forms.TreeNode

        clsPrint = New CKBPrint
        Try

            If clsPrint.IsDefaulPrinter Then

                'Call the print section function to print just the current node and not its subnodes
                objSelectedNode = tvwKB.SelectedNode

                clsPrint.callPrintSection(objSelectedNode, False)

            End If

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_ERROR_PRINTING_SECTION) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - mnuPrint_CompleteSection_Click")
            Exit Sub

        End Try

    End Sub

    Public Sub mnuPrint_EntireBook_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_EntireBook.Popup

        mnuPrint_EntireBook_Click(eventSender, eventArgs)

    End Sub

    ''' <summary>
    ''' Starts PrintEntireBook on a new thread; this handler only sees errors in starting the
    ''' thread, while errors during printing are reported by PrintEntireBook's own catch.
    ''' </summary>
    Public Sub mnuPrint_EntireBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint_EntireBook.Click

        Try

            Dim objthread As System.Threading.Thread

            objthread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf PrintEntireBook))

            objthread.Start()

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_ERROR_PRINTING_BOOK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - mnuPrint_EntireBook_Click")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Empties the tree, then calls subDestroyGlobals; the tree is hidden while it is cleared.
    ''' </summary>
    Private Sub UserControl_Terminate()

        Try

            tvwKB.Visible = False
            tvwKB.Nodes.Clear()

            subDestroyGlobals()
            tvwKB.Visible = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::UserControl_Terminate")

        End Try

    End Sub

    ''' <summary>
    ''' Relays the favourites notification with this control as sender.
    ''' </summary>
    Private Sub hlvHitResult_evtNewKBLinkAddedToFavorites()

        RaiseEvent evtNewKBLinkAddedToFavorites(Me, Nothing)
    End Sub

    Private Function GetRealPath(ByVal strBookSetName As String, ByVal strKeyLink As String, ByVal strServerLoc As String) As String

        Dim clsFavCont As KB_Utilities.CFavorites
        Dim clsFavoritesLoc As KB_Utilities.CFavOCXRepository
        Dim strFavLocation As String
        Dim strTempKeyLink As String

        Try

            clsFavCont = New KB_Utilities.CFavorites
            clsFavoritesLoc = New KB_Utilities.CFavOCXRepository

            strFavLocation = clsFavCont.Location

            strTempKeyLink = strKeyLink

            If InStr(1, strKeyLink, "KB_Favorites", CompareMethod.Text) > 0 Then

                strTempKeyLink = Replace(strTempKeyLink, "My Favorites\", strFavLocation)

            ElseIf InStr(1, strKeyLink, ":", CompareMethod.Text) > 0 Then

                strTempKeyLink = Replace(strTempKeyLink, "My Favorites\", vbNullString)

            ElseIf InStr(1, strKeyLink, "\\", CompareMethod.Text) > 0 Then

                strTempKeyLink = Replace(strTempKeyLink, "My Favorites\", vbNullString)

            ElseIf InStr(1, strKeyLink, "@kb@", CompareMethod.Text) > 0 Then

                strTempKeyLink = clsFavoritesLoc.GetCompleteFilePath(strKeyLink)

            ElseIf InStr(1, strBookSetName, "My Favorites", CompareMethod.Text) > 0 Then

                strTempKeyLink = strFavLocation & strKeyLink

            Else

                strTempKeyLink = strServerLoc & strKeyLink

            End If

            Return strTempKeyLink

        Catch ex As Exception
            Err.Raise(Err.Number, "KB_TreeView::GetRealPath", ex.Message)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Builds a book's location key when its file type is not known beforehand, by reading the
    ''' book's XML file: favourites location plus file for My Favorites, otherwise
    ''' Docs\Set\Folder\File under the server. The first Book_File under Book_Master/Book gives the
    ''' file name and, from its first attribute, the type: for bookset Sales, folder Guide and a
    ''' Book_File "main.htm" typed "htm", the key is
    ''' "&lt;-KB-&gt;Sales\Guide\main.htm&lt;/KB/&gt;htm". Any reading failure, including a missing
    ''' Book node or an attribute-less Book_File, yields an empty string.
    ''' </summary>
    Private Function GetTreeKey(ByVal strBookSetName As String, _
                                 ByVal strBookFolder As String, _
                                 ByVal strBookFile As String)
        Try

            Dim xmlDoc As System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlNode
            Dim xmlBookNode As System.Xml.XmlNode
            Dim strBookXPath As String
            Dim strBookDetailsContent As String
            Dim clsFav As KB_Utilities.CFavorites
            Dim strProductCode As String
            Dim strFileType As String
            Dim strBookSetPath As String
            Dim strTreeKey As String

            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            clsFav = New KB_Utilities.CFavorites

            strTreeKey = "<-KB->"

            ' Favourite keys carry no bookset folder, matching the keys built in the book loaders.
            If InStr(1, strBookSetName, "My Favorites", CompareMethod.Text) > 0 Then

                strBookDetailsContent = clsFav.Location & strBookFile

            Else

                strBookDetailsContent = gstrKBServer & "Docs\" & strBookSetName & "\" & strBookFolder & "\" & strBookFile
                strTreeKey = strTreeKey & strBookSetName & "\"
            End If

            strBookXPath = "Book_Master/Book"

            Try

                xmlDoc.Load(strBookDetailsContent)

                xmlBookNode = xmlDoc.SelectSingleNode(strBookXPath)

                ' A blank folder adds nothing to the key, although the file path above always
                ' includes it.
                If Len(Trim(strBookFolder)) > 0 Then
                    strTreeKey = strTreeKey & strBookFolder & "\"

                End If

                For Each xmlNode In xmlBookNode.ChildNodes

                    If StrComp(xmlNode.Name, "Book_File") = 0 Then

                        strTreeKey = strTreeKey & xmlNode.InnerText & "</KB/>"
                        strFileType = xmlNode.Attributes(0).InnerText

                        ' The type ends the key, as it does where the TOC gives the type; the
                        ' right-click menu reads it there.
                        strTreeKey = strTreeKey & strFileType

                        Exit For

                    End If

                Next xmlNode

                Return strTreeKey

            Catch

                Return vbNullString

            End Try
        Catch ex As Exception
            Err.Raise(Err.Number, "KB_TreeView::GetTreeKey", ex.Message)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Collapses everything and makes the first root the recorded node without highlighting it;
    ''' gboolflag keeps tvwKB_AfterSelect from recording it a second time. On an empty tree Nodes(0)
    ''' throws to the caller.
    ''' </summary>
    Public Sub CollapseAll()
        Me.tvwKB.CollapseAll()
        gboolflag = True
        Me.tvwKB.SelectedNode = Me.tvwKB.Nodes(0)
        gsnode = Me.tvwKB.SelectedNode()
        gboolflag = False
    End Sub

    ''' <summary>
    ''' Swaps the closed-folder image 3 for the open one 4; tvwKB_AfterCollapse reverses it. The
    ''' wait cursor set by tvwKB_BeforeExpand while loading is put back here.
    ''' </summary>
    Private Sub tvwKB_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwKB.AfterExpand

        Try
            If e.Node.ImageIndex = 3 Then
                e.Node.ImageIndex = 4
                e.Node.SelectedImageIndex = 4
            End If

            tvwKB.Cursor = Cursors.Default


            ' gbExpandTree is True only while ExpandTree runs, so only its own expands reach the
            ' Delay call.
            If gbExpandTree = True Then

                Delay(Date.FromOADate(1))
                ' Needed because some books were not expanding during Mass Replace

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::tvwKB_AfterExpand")
        End Try

    End Sub

    Private Sub tvwKB_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwKB.BeforeExpand
        '******************************************************************************
        '* Procedure : tvwKB_BeforeExpand
        '* Purpose   : Add the child nodes to the parent node within the tree view control.
        '*             NOTE: This routine is Duplicated in the tvwNav AfterExpand() event.
        '                     anychanges in this form should also be made in NavOcx.frm.
        '* Created   : 06/01/1999
        '******************************************************************************

        Dim strTest As String
        Dim strFilepath As String
        Dim strTempBook As String
        Dim objFavorites As KB_Utilities.CFavorites
        Dim objGeneralTasks As KB_GeneralTasks.CTasks
        Dim clsWebInfo As cWebInfo

        'adding the code to the before expand if the expanding node has a dummy node
        'only then contents for that book has to be loaded

        Try

            'find the name of value of the dummy node that is being added
            strTest = objResource.getString("str" & gERR_LOADING_BOOKS_CONTS)

            objFavorites = New KB_Utilities.CFavorites

            ' Only a node whose first child is the loading placeholder is filled; once the
            ' placeholder has been removed, later expands skip this block.
            If StrComp(e.Node.FirstNode.Text, strTest) = 0 Then

                tvwKB.Cursor = Cursors.WaitCursor

                objGeneralTasks = New KB_GeneralTasks.CTasks

                strFilepath = gstrKBServer & "Docs\"
                '10/14/2000
                'check the folder path if fails go to the corrupt option where u will a msg box and a option to default
                'the installation
                clsWebInfo = New cWebInfo

                ' Without the Docs folder the help text is shown and the placeholder removed, so
                ' that book stays empty until the tree is rebuilt.
                If (Not clsWebInfo.CheckFolderExists(strFilepath)) Then
                    MsgBox(objGeneralTasks.TACHelpInformation, MsgBoxStyle.Information, "KB_TreeView::BeforeExpand()")
                    e.Node.FirstNode.Remove()
                    Exit Sub
                End If

                gstrLinkType = "<KB>"
                ' The placeholder Tag minus its "<KB>" prefix is the contents path: favourite
                ' paths lose "My Favorites\" and are taken from the favourites location, others
                ' are appended to the server's Docs\ path.
                gstrBook = Strings.Right(e.Node.FirstNode.Tag, Len(e.Node.FirstNode.Tag) - 4)

                If InStr(1, gstrBook, "My Favorites", CompareMethod.Text) > 0 Then

                    gstrBook = Replace(gstrBook, "My Favorites\", vbNullString)
                    strTempBook = objFavorites.Location & gstrBook

                Else

                    strTempBook = strFilepath & gstrBook

                End If

                ' gstrBook then becomes the book's own Tag and objGlobalNode the book, because
                ' subContents keys top-level headings from the part of gstrBook before "<-KB->"
                ' and adds them under objGlobalNode.
                gstrBook = e.Node.Tag

                objGlobalNode = e.Node

                'the function call below loads all the book contents for a particular node
                subLoadBookContents(strTempBook)

                ' Removing the placeholder only after loading stops a second load, since the next
                ' expand finds a heading as first child.
                e.Node.FirstNode.Remove()

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "tvwkb::BeforeExpand")

        End Try

    End Sub

    ''' <summary>
    ''' Records and highlights the node unless gboolflag marks the selection as programmatic, then
    ''' raises navigatepage for the node's file. "&lt;KB&gt;" links resolve under the server's Docs
    ''' folder; favourites are handled as "&lt;MD&gt;", either a stored KB link resolved through the
    ''' repository or a file path. Nothing is raised when the file is missing, when the target
    ''' equals gstrcurrentfilelocation, or while gbbadacro is set.
    ''' </summary>
    Private Sub tvwKB_AfterSelect(ByVal sender As Object, ByVal eventargs As System.Windows.Forms.TreeViewEventArgs) Handles tvwKB.AfterSelect

        Try

            Dim strFilepath As String
            Dim strBookmark As String
            Dim strBookLink As String
            Dim strLinkType As String
            Dim objClsFavAcro As KB_Utilities.CFavOCXRepository
            Dim objClsFavs As KB_Utilities.CFavorites
            Dim strLocation As String
            Dim clsWebInfo As cWebInfo
            Dim objClsFavRepository As KB_Utilities.CFavOCXRepository
            Dim objGeneralTasks As KB_GeneralTasks.CTasks

            If Not gboolflag Then

                gsnode = eventargs.Node

                gsnode.BackColor = System.Drawing.Color.LightGray

            End If

            strBookLink = funGetFileLink(eventargs.Node.Tag)

            ' Any Tag mentioning "My Favorites" is treated as a favourite, whatever its prefix.
            If InStr(1, eventargs.Node.Tag, "My Favorites", CompareMethod.Text) > 0 Then
                strLinkType = "<MD>"
            Else
                strLinkType = Strings.Left(eventargs.Node.Tag, 4)
            End If

            clsWebInfo = New cWebInfo
            objClsFavRepository = New KB_Utilities.CFavOCXRepository
            objGeneralTasks = New KB_GeneralTasks.CTasks

            If (StrComp(strLinkType, "<KB>") = 0 Or StrComp(strLinkType, "<MD>") = 0) And Len(strBookLink) > 0 Then

                ' For page and document links the bookmark is split off by its length; ".htm" also
                ' matches ".html".
                If InStr(LCase(strBookLink), ".htm") Or InStr(LCase(strBookLink), ".html") Or InStr(LCase(strBookLink), ".doc") Then

                    strBookmark = funReturnBookmark(strBookLink)
                    strBookLink = Strings.Left(strBookLink, Len(strBookLink) - Len(strBookmark))

                End If

                Select Case strLinkType
                    Case "<KB>"

                        strBookLink = gstrKBServer & "Docs\" & strBookLink

                        ' A missing Docs folder shows the help text; a missing file just ends the
                        ' handler.
                        If (Not clsWebInfo.CheckFolderExists(gstrKBServer & "Docs\")) Then
                            MsgBox(objGeneralTasks.TACHelpInformation, MsgBoxStyle.Information, "KB_TreeView::tvwKB_AfterSelect")
                            Exit Sub
                        End If

                        If (Not clsWebInfo.CheckFileExists(strBookLink)) Then
                            Exit Sub
                        End If

                        strLocation = strBookLink & strBookmark

                        ' Comparing with gstrcurrentfilelocation keeps a reselection of the page
                        ' already shown from raising the event again.
                        If StrComp(strLocation, gstrcurrentfilelocation) <> 0 Then
                            If gbbadacro = False Then
                                RaiseEvent navigatepage(strBookLink, strBookmark)
                            End If
                        End If

                    Case "<MD>"

                        strFilepath = funGetFileType(eventargs.Node.Tag)

                        ' check the protocol if "fulllink" then it means it is a document for favorites nodes

                        If InStr(1, strFilepath, "FullLink", CompareMethod.Text) > 0 Then

                            ' A "FullLink" type means the favourite stores a KB link rather than a
                            ' file; it is resolved through the repository and its bookmark split
                            ' off.
                            objClsFavAcro = New KB_Utilities.CFavOCXRepository

                            If Not objClsFavAcro Is Nothing Then

                                strBookLink = (funReplaceSpecialCharacters(strBookLink))
                                strBookLink = objClsFavAcro.GetCompleteFilePath(strBookLink)

                                If Len(Trim(strBookLink)) > 0 Then

                                    strBookmark = funReturnBookmark(strBookLink)

                                    strBookLink = Strings.Left(strBookLink, Len(strBookLink) - Len(strBookmark))

                                End If

                            End If

                            'Change this error message appropriately, so that it explains that acronym was not found
                            If Len(strBookLink) = 0 Or Not clsWebInfo.CheckFileExists(strBookLink) Then
                                ' A link that resolves to nothing or to a missing file is replaced
                                ' by the troubleshooting page.
                                strBookLink = objClsFavRepository.GetCompleteFilePath("KBT@kb@KB_Help@kb@Troubleshooting@kb@Favorites Link Not Found")
                                ' The troubleshooting page is opened below, without the
                                ' favourite's bookmark.
                                strBookmark = vbNullString
                            End If


                        Else

                            ' A relative favourite path, one with no ":", "\\" or "//", is taken
                            ' from the favourites location.
                            If InStr(1, strBookLink, ":", CompareMethod.Text) = 0 And InStr(1, strBookLink, "\\", CompareMethod.Text) = 0 And InStr(1, strBookLink, "//", CompareMethod.Text) = 0 Then
                                objClsFavs = New KB_Utilities.CFavorites

                                If Not objClsFavs Is Nothing Then

                                    strLocation = objClsFavs.Location

                                End If

                                strBookLink = strLocation & strBookLink

                            End If

                        End If

                        ' A missing file, including a missing troubleshooting page, ends the
                        ' handler without an event.
                        If Not clsWebInfo.CheckFileExists(strBookLink) Then

                            Exit Sub

                        End If

                        If Len(strBookLink) > 0 Then

                            strLocation = strBookLink & strBookmark

                            If StrComp(strLocation, gstrcurrentfilelocation) <> 0 Then
                                If gbbadacro = False Then
                                    RaiseEvent navigatepage(strBookLink, strBookmark)
                                End If
                            End If
                        End If

                End Select

            End If

        Catch ex As Exception
            Err.Raise(Err.Number, "KB_TreeView:: tvwKB_AfterSelect", ex.Message)
            Exit Sub
        End Try

    End Sub

    Private Sub mnuCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCloseAll.Click

        Try

            tvwKB.CollapseAll()

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::mnuCloseAll::Click")

        End Try


    End Sub

    ''' <summary>
    ''' Turns the file URL of a shown page back into a link "Set@kb@Title#bookmark", with bookset
    ''' names replaced by acronyms, and records the local path in gstrcurrentfilelocation.
    ''' Favourites pages and the main, contacts and notices pages give an empty result. The title is
    ''' looked up by the page's path in the bookset's Search_Words\KB_Titles.xml; a page not listed
    ''' there also gives an empty result.
    ''' </summary>
    Public Function GetFullLinkFromPhysicalPath(ByVal strpath As String) As String

        Dim intSearchBookContents As Integer
        Dim intSearchContacts As Integer
        Dim intSearchNotices As Integer
        Dim strServerDocs As String
        Dim strPagePath As String
        Dim strBooksetName As String
        Dim strBookmark As String
        Dim strSearchInTitles As String
        Dim strFullLink As String
        Dim strTitles As String
        Dim clsKBContentRepositories As KB_Utilities.CKBContentRepositories

        Try

            clsKBContentRepositories = New KB_Utilities.CKBContentRepositories

            intSearchBookContents = InStr(1, strpath, "kb_main.htm", CompareMethod.Text)
            intSearchContacts = InStr(1, strpath, "Docs/kb_contacts.htm", CompareMethod.Text)
            intSearchNotices = InStr(1, strpath, "Docs/kb_notices.htm", CompareMethod.Text)

            If InStr(1, strpath, "KB_Favorites", CompareMethod.Text) = 0 And intSearchBookContents = 0 And intSearchContacts = 0 And intSearchNotices = 0 Then

                ' Drops "file:///"; a path with no drive letter ("file:///srv/kb/...") keeps its
                ' root "/".
                strpath = Strings.Right(strpath, (Len(strpath) - IIf(Mid(strpath, 10, 1) = ":", 8, 7)))
                ' Only "%20" is decoded; other escapes stay as they are.
                strpath = strpath.Replace("%20", " ")
                strpath = strpath.Replace("/", "\")
                ' The server's part as the tree writes it (gstrKBServer may hold "/").
                strpath = Replace(strpath, Replace(gstrKBServer, "/", "\"), gstrKBServer, 1, 1, CompareMethod.Text)
                gstrcurrentfilelocation = strpath
                strServerDocs = gstrKBServer & "Docs\"
                ' Keeps the part after the last "Docs\", here "Set\Folder\page.htm#b". strBooksetName
                ' becomes "Set" and strPagePath "Folder\page.htm#b". A path with no "\" after
                ' "Docs\" makes Left fail and ends in the error box.
                strPagePath = Strings.Right(strpath, Len(strpath) - (InStrRev(strpath, "Docs\", -1, CompareMethod.Text) + Len("Docs\")) + 1)
                strBooksetName = Strings.Left(strPagePath, InStr(1, strPagePath, "\", CompareMethod.Text) - 1)
                strPagePath = Strings.Right(strPagePath, Len(strPagePath) - InStr(1, strPagePath, "\", CompareMethod.Text))


                ' Continuing the example, "Folder\page.htm#b" gives strBookmark "b" and
                ' strPagePath "Folder\page.htm".
                If InStr(1, strPagePath, "#", CompareMethod.Text) <> 0 Then
                    strBookmark = Strings.Right(strPagePath, (Len(strPagePath) - InStr(1, strPagePath, "#", CompareMethod.Text)))
                    strPagePath = Strings.Left(strPagePath, InStr(1, strPagePath, "#", CompareMethod.Text) - 1)

                End If

                strTitles = strServerDocs & strBooksetName & "\Search_Words\KB_Titles.xml"
                ' SearchInTitles matches the first attribute of a title entry against
                ' "Folder\page.htm" without regard to case and gives back its third attribute as
                ' the title.
                strSearchInTitles = SearchInTitles(strPagePath, strTitles)

                strFullLink = strBooksetName & "@kb@" & strSearchInTitles
                ' The acronym swap is applied before checking whether a title was found; without
                ' one, the function returns the empty title, not the bookset-only link.
                strFullLink = clsKBContentRepositories.replaceWithAcro(strFullLink)

                If strSearchInTitles <> vbNullString Then

                    If strBookmark <> vbNullString Then

                        GetFullLinkFromPhysicalPath = strFullLink & "#" & strBookmark

                    Else

                        GetFullLinkFromPhysicalPath = strFullLink

                    End If

                Else

                    GetFullLinkFromPhysicalPath = strSearchInTitles

                End If

            Else

                GetFullLinkFromPhysicalPath = strSearchInTitles

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::GetFullLinkFromPhysicalPath")

        End Try

    End Function


    Private Function SearchInTitles(ByVal strsearchstring As String, ByVal strpath As String) As String
        '******************************************************************************
        '* Procedure : SearchInTitles
        '* Purpose   : This function will loop thru the title xml file and check for titles
        '*             starting with the string you send.
        '* Input     : substring, path of the title xml file
        '* Output    : name of the respective title selected from the file.
        '* Created   : 07/05/2001
        '******************************************************************************


        Dim xmlTitles As System.Xml.XmlTextReader

        ' Reads the file forward only; the first node with attributes whose first attribute
        ' matches wins. No match, or a matching entry with fewer than three attributes, leaves the
        ' result as Nothing.
        Try

            Dim strNewTitle As String

            xmlTitles = New System.Xml.XmlTextReader(strpath)
            xmlTitles.XmlResolver = Nothing

            While xmlTitles.Read

                If xmlTitles.HasAttributes Then

                    If xmlTitles.GetAttribute(0).ToLower = strsearchstring.ToLower Then

                        strNewTitle = xmlTitles.GetAttribute(2)
                        xmlTitles.Close()
                        Return strNewTitle

                    End If
                End If

            End While
            xmlTitles.Close()

        Catch
            ' A failed read still lets go of the file.
            If Not xmlTitles Is Nothing Then xmlTitles.Close()
        End Try

    End Function


    Private Sub ShowInContents(ByVal strfulllink As String, ByVal bkmark As String)
        Dim i As Integer
        Dim j As Integer
        Dim objNode As System.Windows.Forms.TreeNode
        Dim sobjectNode As System.Windows.Forms.TreeNode
        Dim strcategory As String
        Dim strtempBookmark As String
        Dim strBookname As String
        Dim ssubobjectNode As System.Windows.Forms.TreeNode
        Dim sbok As String
        Dim bmk As String
        Dim blnNodeFound As Boolean
        Dim strcategory1 As String
        Dim sintch As Short
        Dim clsFav As KB_Utilities.CFavOCXRepository
        Dim strFilepath As String
        Dim strkey As String
        Dim strtempfulllink As String
        Dim strtempnewlink As String
        Dim strNewKbKey As String
        Dim strCategoryFilePath As String
        Dim strBookmark As String

        ' While the node last left lies in the favourites categories, the search is skipped.
        If bMyFavourite = True Then Exit Sub

        Try

            clsFav = New KB_Utilities.CFavOCXRepository

            strfulllink = clsFav.checkAndReplaceAcroWithBookSet(strfulllink)

            strkey = funGetLeftFullLink(strfulllink)

            Me.Cursor = Cursors.WaitCursor
            While j < tvwKB.Nodes.Count

                If strkey = Trim(tvwKB.Nodes(j).Text) Then


                    objNode = tvwKB.Nodes(j)
                    objNode.Expand()

                    strcategory = funGetLeftFullLink(strfulllink)

                    i = searchincategories(gckbKBs(j), strcategory)
                    objNode = tvwKB.Nodes(j).Nodes(i)
                    objNode.Expand()

                    gboolflag = True
                    tvwKB.SelectedNode = objNode
                    gboolflag = False

                    strBookname = getbookname(strcategory, j)

                    strCategoryFilePath = gstrKBServer & "Docs\" & strkey & "\KB_BookCategories.xml"

                    ' As in ExpandTree, a text-free categories root makes the book search start at
                    ' the category node and run along its siblings.
                    If CheckForMDBFile(strCategoryFilePath) = -1 Then

                        sobjectNode = objNode    ' added for final database change

                    Else

                        sobjectNode = objNode.FirstNode

                    End If

                    While objNode.GetNodeCount(False) <> 0

                        If strBookname = sobjectNode.Text Then

                            objNode = sobjectNode
                            objNode.Expand()               ' expand the book level sub nodes

                            blnNodeFound = True

                            Exit While

                        End If

                        sobjectNode = sobjectNode.NextNode

                    End While

                End If

                j = j + 1

                If blnNodeFound Then

                    Exit While

                End If

            End While

            Dim strTempBookkeyword As String

            While strfulllink <> vbNullString

                strtempBookmark = funGetLeftFullLink(strfulllink)

                sobjectNode = objNode.FirstNode

                While objNode.GetNodeCount(False) <> 0

                    'check wheather this is the last
                    strTempBookkeyword = getacrosforlinks(sobjectNode.Tag)

                    objNode.Expand()

                    If strtempBookmark = strTempBookkeyword Then
                        objNode = sobjectNode
                        Exit While
                    End If
                    sobjectNode = sobjectNode.NextNode

                End While

            End While

        Catch ex As Exception
        End Try
        Dim strActBKmark As String
        ' A leaf node stands for the whole page, so its path becomes gstrcurrentfilelocation. For
        ' a node with children, the bookmark in its own Tag is compared first, then each child's,
        ' and the first child with a matching bookmark becomes the node. A failure here sets
        ' gbbadacro, which keeps tvwKB_AfterSelect from raising navigation events until
        ' callShowInContents clears it.
        If (Not bkmark = vbNullString) Then

            Try

                If objNode.GetNodeCount(False) = 0 Then

                    strtempnewlink = objNode.Tag
                    strNewKbKey = Getfullpath(strtempnewlink)
                    gstrcurrentfilelocation = strNewKbKey
                Else

                    With objNode
                        strtempnewlink = .Tag
                        strActBKmark = funReturnBookmark(strtempnewlink)
                        .Tag = strtempnewlink
                    End With
                    strBookmark = strActBKmark
                    strBookmark = GetActBookMark(strBookmark)
                    If bkmark <> strBookmark Then
                        objNode.Expand()
                        sobjectNode = objNode.FirstNode
                        While objNode.GetNodeCount(False) <> 0
                            With sobjectNode
                                strtempnewlink = .Tag
                                strActBKmark = funReturnBookmark(strtempnewlink)
                                .Tag = strtempnewlink
                            End With
                            strBookmark = strActBKmark
                            strBookmark = GetActBookMark(strBookmark)
                            If bkmark = strBookmark Then
                                objNode = sobjectNode
                                Exit While
                            End If
                            sobjectNode = sobjectNode.NextNode
                        End While
                    End If
                End If
            Catch ex As Exception
                'to handle case when subchildren are not present under the node
                gbbadacro = True
            End Try
        End If
        gsnode = objNode

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Drops the first character of a bookmark taken from a Tag and keeps what comes before
    ''' "&lt;/KB/&gt;": "#sec2&lt;/KB/&gt;htm" gives "sec2". Empty input comes back as is; input
    ''' without "&lt;/KB/&gt;" makes Left fail on a negative length, shows the error and returns
    ''' Nothing.
    ''' </summary>
    Private Function GetActBookMark(ByVal strtempbkmark As String) As String

        Try
            If strtempbkmark <> vbNullString Then
                strtempbkmark = Strings.Right(strtempbkmark, (Len(strtempbkmark) - 1))
                strtempbkmark = Strings.Left(strtempbkmark, (InStr(1, strtempbkmark, "</KB/>", CompareMethod.Text) - 1))
            End If


            GetActBookMark = strtempbkmark

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::GetActBookMark")
        End Try
    End Function


    ''' <summary>
    ''' Steps to the previous or next page node, or re-finds the current one, by status
    ''' ("PreviousNode", "NextNode" or another value such as "CurrentNode"). When the recorded
    ''' node's Tag already contains the current page's path below Docs\, it steps from there;
    ''' otherwise ShowInContents first locates the link, split at "#" into link and bookmark.
    ''' gbbadacro is cleared at the start and at the end.
    ''' </summary>
    Public Sub callShowInContents(ByVal strfulllink As String, ByVal status As String)

        Dim strbookmark As String

        Try

            gbbadacro = False

            Dim strcurrlocation As String
            Dim strglobal As String
            Dim strKBServer As String
            strKBServer = gstrKBServer & "Docs\"
            ' Cuts gstrcurrentfilelocation after the server's Docs\ part: with gstrKBServer
            ' "c:\kb\" and location "c:\kb\Docs\Sales\a.htm", Right keeps 22 - 1 - 11 + 1 = 11
            ' characters, "Sales\a.htm".
            strcurrlocation = Strings.Right(gstrcurrentfilelocation, Len(gstrcurrentfilelocation) - InStr(1, gstrcurrentfilelocation, strKBServer, CompareMethod.Text) - Len(strKBServer) + 1)

            If Not gsnode Is Nothing AndAlso InStr(1, gsnode.Tag, strcurrlocation, CompareMethod.Text) <> 0 Then
                SelectPrevNextNode(status)

            Else

                If InStr(1, strfulllink, "#", CompareMethod.Text) Then

                    strbookmark = Strings.Right(strfulllink, (Len(strfulllink) - InStr(1, strfulllink, "#", CompareMethod.Text)))
                    strfulllink = Strings.Left(strfulllink, (InStr(1, strfulllink, "#", CompareMethod.Text) - 1))

                End If

                ShowInContents(strfulllink, strbookmark)
                ' For "CurrentNode" a gbbadacro set by ShowInContents stays on through
                ' SelectPrevNextNode, so selecting the found node raises no navigation; for
                ' stepping it is cleared so the new page is shown.
                If Not status = "CurrentNode" Then
                    gbbadacro = False
                End If
                SelectPrevNextNode(status)
            End If

            gbbadacro = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::callShowInContents")
        End Try
    End Sub

    ''' <summary>
    ''' Called from tvwKB_BeforeSelect, so gsnode is still the node being left: its highlight is
    ''' removed, and bMyFavourite records whether its grandparent's text is exactly "My Favorites".
    ''' A gsnode of Nothing changes nothing.
    ''' </summary>
    Public Sub changenodebackcolor()

        Try
            If gsnode Is Nothing = False Then  ' it will be null if the corrupt repository has been defaulted.

                gsnode.BackColor = System.Drawing.Color.White

                bMyFavourite = False

                If gsnode.Parent Is Nothing = False Then
                    If gsnode.Parent.Parent Is Nothing = False Then
                        If StrComp(gsnode.Parent.Parent.Text, "My Favorites") = 0 Then bMyFavourite = True
                    End If
                End If
            End If
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::ChangeNodeBackcolor")

        End Try

    End Sub

    Private Sub tvwKB_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwKB.BeforeSelect

        Try
            changenodebackcolor()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_TreeView::tvKB_BeforeSelect")

        End Try
    End Sub

    Private Sub SelectPrevNextNode(ByVal strnodestatus As String)

        Dim sinti As Integer
        Dim saveNode As System.Windows.Forms.TreeNode
        Dim objNode As System.Windows.Forms.TreeNode
        saveNode = gsnode
        Try
            If strnodestatus = "PreviousNode" Then
                objNode = gsnode
                gsnode = gsnode.PrevVisibleNode
                ' Stepping back onto anything other than the parent lands on a preceding subtree,
                ' so the walk descends to that subtree's last descendant, the node just above in
                ' display order.
                If gsnode Is objNode.Parent = False Then
                    While gsnode.GetNodeCount(False) > 0
                        gsnode = gsnode.LastNode
                    End While
                End If
                sinti = InStr(CStr(gsnode.Tag), "</KB/>", CompareMethod.Text)
                While sinti = 0
                    objNode = gsnode
                    gsnode = gsnode.PrevVisibleNode
                    If gsnode Is objNode.Parent = False Then
                        ' Inside the loop, a collapsed node is expanded first so its last
                        ' descendants are shown in the tree.
                        If gsnode.IsExpanded = False Then gsnode.Expand()
                        While gsnode.GetNodeCount(False) > 0
                            gsnode = gsnode.LastNode
                        End While
                    End If
                    If gsnode.Tag Is Nothing = False And InStr(CStr(gsnode.Tag), "@kb@", CompareMethod.Text) = 0 Then
                        gsnode = saveNode
                        sinti = 1
                    Else
                        sinti = InStr(CStr(gsnode.Tag), "</KB/>", CompareMethod.Text)

                    End If
                End While
            ElseIf strnodestatus = "NextNode" Then
                ' Stepping forward expands the current node first so NextVisibleNode enters its
                ' children; each node passed is selected with gboolflag set, which keeps it from
                ' being recorded.
                If gsnode.GetNodeCount(False) > 0 Then gsnode.Expand()
                If gsnode.NextVisibleNode Is Nothing = False Then
                    gsnode = gsnode.NextVisibleNode
                End If
                sinti = InStr(CStr(gsnode.Tag), "</KB/>", CompareMethod.Text)
                While sinti = 0
                    If gsnode.Tag Is Nothing = False And InStr(CStr(gsnode.Tag), "@kb@", CompareMethod.Text) = 0 Then
                        gsnode = saveNode
                        Exit While
                    End If
                    gboolflag = True
                    tvwKB.SelectedNode = gsnode
                    gboolflag = False
                    sinti = InStr(CStr(gsnode.Tag), "</KB/>", CompareMethod.Text)
                    If sinti = 0 Then
                        If gsnode.GetNodeCount(False) > 0 Then gsnode.Expand()
                        If gsnode.NextVisibleNode Is Nothing = False Then
                            gsnode = gsnode.NextVisibleNode
                        Else
                            ' The end of the tree without a further page: the recorded node stays.
                            gsnode = saveNode
                            Exit While
                        End If
                    End If
                End While

            End If
            ' Selecting without gboolflag lets tvwKB_AfterSelect record the node and raise
            ' navigation for it.
            tvwKB.SelectedNode = gsnode
            gsnode.BackColor = System.Drawing.Color.LightGray
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Restores the closed-folder image when a node whose image was swapped to 4 collapses.
    ''' </summary>
    Private Sub tvwKB_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwKB.AfterCollapse

        If e.Node.ImageIndex = 4 Then

            e.Node.ImageIndex = 3
            e.Node.SelectedImageIndex = 3

        End If

    End Sub

    ''' <summary>
    ''' Makes sure gsnode refers to a node, falling back to the first root; on an empty tree
    ''' Nodes(0) throws to the caller.
    ''' </summary>
    Public Sub setglobalnode()

        If gsnode Is Nothing Then

            gsnode = tvwKB.Nodes(0)

        End If

    End Sub

    ''' <summary>
    ''' Returns -1 only when the file loads and its BookSet_Categories root has no text at all; a
    ''' root with text, a missing root or a failed load all give 0. A root holding only empty
    ''' elements has no text, so it gives -1 here while bCheckCategoryinKBBookCategories, which
    ''' tests for child nodes, gives False.
    ''' </summary>
    Private Function CheckForMDBFile(ByVal strCategoryFile As String) As Short

        Dim xmlDocument As System.Xml.XmlDocument

        Try

            xmlDocument = New Xml.XmlDocument
            xmlDocument.XmlResolver = Nothing
            xmlDocument.Load(strCategoryFile)

            If Not xmlDocument Is Nothing Then

                If xmlDocument.SelectSingleNode("BookSet_Categories").InnerText = vbNullString Then

                    Return -1

                End If

            End If

        Catch
            Return 0

        End Try

    End Function

    ' Bug 2841 fixed.
    Public Function bCheckCategoryinKBBookCategories(ByVal vstrBookCatePath As String) As Boolean
        ' True only when the file loads and its BookSet_Categories root has no child nodes; child
        ' nodes, a failed load or a missing root give False. categoryload adds no category nodes
        ' for a bookset that gets True.
        Try
            Dim xmlDocument As System.Xml.XmlDocument

            xmlDocument = New System.Xml.XmlDocument
            xmlDocument.XmlResolver = Nothing
            bCheckCategoryinKBBookCategories = False

            Try
                xmlDocument.Load(vstrBookCatePath)
                If (xmlDocument.SelectSingleNode("BookSet_Categories").HasChildNodes) Then
                    Return False
                Else
                    Return True
                End If
            Catch
            End Try
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub PrintEntireBook()

        Try

            'Get the root of the node

            Dim clsPrint As CKBPrint
            Dim objSelectedNode As System.Windows.Forms.TreeNode
            Dim objParentNode As System.Windows.Forms.TreeNode
            Dim objPreviousNode As System.Windows.Forms.TreeNode

            clsPrint = New CKBPrint

            If clsPrint.IsDefaulPrinter Then

                ' This runs on its own thread: the tree is read and expanded on the thread that
                ' owns it.
                objSelectedNode = Me.Invoke(New Func(Of System.Windows.Forms.TreeNode)(Function() tvwKB.SelectedNode))
                objParentNode = objSelectedNode.Parent
                objPreviousNode = objSelectedNode

                ' Walks up while the node is a book or heading (its Tag holds "@kb@"), so
                ' objPreviousNode ends as the book, below its category or bookset node.
                While Not objParentNode Is Nothing And InStr(1, objSelectedNode.Tag, "@kb@") > 0

                    objPreviousNode = objSelectedNode
                    objSelectedNode = objParentNode
                    objParentNode = objSelectedNode.Parent

                End While

                ' Expands the selected node on the UI thread, which fills it through
                ' tvwKB_BeforeExpand if it still holds a placeholder.
                Me.Invoke(New MethodInvoker(Sub() tvwKB.SelectedNode.Expand()))

                'Call the print section function to print just the current node and not its subnodes
                clsPrint.callPrintSection(objPreviousNode, True)

            End If

        Catch ex As Exception

            gstrMsg = objResource.getString("str" & gERR_ERROR_PRINTING_BOOK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_Tree - mnuPrint_EntireBook_Click")
            Exit Sub

        End Try
    End Sub
End Class
