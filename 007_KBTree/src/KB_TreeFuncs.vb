Option Strict Off
Option Explicit On

Imports KB_GeneralTasks
Imports KB_Utilities

Module KB_TreeFuncs
    ' 5/20/2005 - this variable is used to store the date time for the subroutine  SelectDateRetrieval.
    Private mstrDate As String

    Public Sub subLoadGlobals()
        'This procedure populates the global variable with the basic information that describes the
        'installed KB's.  Additional information pertaining to the content and structure of the KB's
        'is read in with the subLoadKBData function

        ' Declare objects to be used
        Try
            Dim objKBuilder As KB_Utilities.CHKLMKBuilder
            Dim objRegistry As New KB_Utilities.CRegistry

            objKBuilder = New KB_Utilities.CHKLMKBuilder

            If Not objRegistry Is Nothing Then
                gstrKBClient = objKBuilder.ClientPath
            End If
            ' Leaves no KB loaded, so subLoadKBData rebuilds the set from scratch.
            Call subDestroyGlobals()

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_KBUTILITES_NOT_INSTALLED) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "KB_TreeFuncs - subLoadGlobals ")
        End Try

    End Sub

    Public Sub subDestroyGlobals()
        'This function cleans up the global object array by setting all the objects to  nothing
        '6-16-2005 changed the function name from subDestroyObjects to
        'subDestroyGlobals, changed the variable intKBs to count the number of KB's
        'that set to nothing
        Try
            ' Objects are released from the top down, and the array keeps its size; only gintKBs
            ' and intCurrentKB return to 0.
            While gintKBs > 0
                gckbKBs(gintKBs - 1) = Nothing
                gintKBs = gintKBs - 1
            End While
            intCurrentKB = 0
        Catch ex As Exception
            Err.Raise(Err.Number, "KB_TreeFuncs - subDestroyGlobals ", ex.Message)
        End Try
    End Sub

    Public Sub subLoadKBData()
        'This function is called the first time the KB_Tree is opened.  Its
        'purpose is to create several objects.
        '6/21/2005 changed the variable name from intKnowledgeBases to intKBs
        ' Declare variables - Added from VB6
        Dim domDOMDOC As System.Xml.XmlDocument
        Dim objTasks As KB_GeneralTasks.CTasks
        Dim objSysInfo As KB_Utilities.CSystemInfo

        Try
            domDOMDOC = New System.Xml.XmlDocument
            objSysInfo = New KB_Utilities.CSystemInfo
            objTasks = New KB_GeneralTasks.CTasks

            ' Getfullpath and the KB_Selection.xml path both append "Docs\" directly to
            ' gstrKBServer, so it must end with a backslash.
            gstrKBServer = objTasks.AppendBackSlash(gstrKBServer)

            Try

                domDOMDOC.Load(gstrKBServer & "Docs\KB_Selection.xml")
                ' This runs only when KB_Selection.xml loads without error; the loaded document is
                ' not used afterwards. Errors raised by LoadBookSetInfoIntoGlobals also land in
                ' the handler below and show the help message.
                Call LoadBookSetInfoIntoGlobals()

            Catch myexceptionerr As Exception

                MsgBox(objTasks.TACHelpInformation(), MsgBoxStyle.Information, "KB_Tree - SubLoadKBData()")

            End Try

            'Current kb is initialized to 0
            intCurrentKB = 0

            'Initializing each object in the array. Changed the look condition from gintknowledgebases
            'to gintKbs 6-21-05
            For intCurrentKB = 0 To gintKBs
                If (gckbKBs(intCurrentKB) Is Nothing) Then
                    gckbKBs(intCurrentKB) = New CKbuilder
                End If
            Next

            intCurrentKB = 0

            'This loop reads the TOC of every KB for every KB configured in the system.
            While intCurrentKB < gintKBs
                ' While subLoadKBTOC runs, the global intCurrentKB equals the index passed in; it
                ' is reset to 0 once every TOC is read.
                gckbKBs(intCurrentKB).subLoadKBTOC(intCurrentKB)
                intCurrentKB = intCurrentKB + 1
            End While

            'Init the Current KB index to the original (i.e., first) KB
            intCurrentKB = 0

        Catch ex As Exception

            '''Added From VB6 Also

            gstrMsg = objResource.getString("str" & gERR_KBUTILITES_NOT_INSTALLED) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "KB_TreeFuncs - subLoadGlobals ")

        End Try

    End Sub ''' End of the Procedure

    ''' <summary>
    ''' Returns the value of the last AddDate attribute after character replacement, or Nothing when
    ''' there is none; On Error Resume Next skips failing attributes.
    ''' </summary>
    Private Function GetAttributes(ByRef xml_namedNodeMap As System.Xml.XmlNamedNodeMap) As String
        'This procedure returns the value of the AddDate attribute of the
        'Bookset elements within the KB_Selection.XML file.
        On Error Resume Next

        Dim i As Integer
        Dim xml_attr As System.Xml.XmlAttribute
        Dim strTemp As String


        For i = 0 To xml_namedNodeMap.Count - 1
            xml_attr = xml_namedNodeMap.Item(i)
            strTemp = funReplaceCharacters(xml_attr.Value)
            Select Case xml_attr.Name
                Case "AddDate"
                    GetAttributes = strTemp
            End Select
        Next

    End Function

    Public Sub subPreferenceLoad()
        'This function is called to Load Global Variables from Configuration file
        Try
            Dim objCollection As Collection
            Dim intCount As Short
            Dim intCnt As Short
            Dim objContent As New KB_Utilities.CContent

            ' Both strings are cleared first so repeated calls do not append the same names again.
            gstrKBPref = vbNullString
            gstrTopicsPref = vbNullString

            If Not (objContent Is Nothing) Then
                gboolFavPref = objContent.HideFavorites
                gboolIconsPref = objContent.HideIcons
            End If
            'Legacy content
            'Objective: To get the list of Knowledge Bases and Topics that are to be hidden from the KB Selection List.
            'Date : Jan 6, 2001
            intCount = 1
            objContent = New KB_Utilities.CContent
            objCollection = objContent.HideKB

            If Not (objCollection Is Nothing) Then
                intCnt = objCollection.Count
                While intCount <= intCnt
                    ' Hidden names "A" and "B" become "<A><B>". A missing collection leaves the
                    ' string empty.
                    gstrKBPref = gstrKBPref & ("<" + objCollection.Item((intCount)) + ">")
                    intCount = intCount + 1
                End While
            End If

            intCount = 1
            objContent = New KB_Utilities.CContent
            objCollection = objContent.HideTopics

            If Not (objCollection Is Nothing) Then
                intCnt = objCollection.Count
                While intCount <= intCnt
                    gstrTopicsPref = gstrTopicsPref & ("<" + objCollection(intCount) + ">")
                    intCount = intCount + 1
                End While
            End If

        Catch ex As Exception
            Err.Raise(Err.Number, "KB_TreeFuncs - subPreferenceLoad ", ex.Message)
        End Try
    End Sub


    Public Function funReturnBookmark(ByRef rstrTemp As String) As String
        'This function removes the "<Bookmark> from the encoded text
        'value.
        Try
            Dim objTasks As New CTasks
            funReturnBookmark = objTasks.funReturnBookmark(rstrTemp)

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_GETTING_BOOKMARK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funReturnBookmark")
        End Try

    End Function

    Public Function funGetFullLink(ByVal vstrNode As String) As String
        'This function pulls the full link out of the tag
        Try
            Dim intDelimiterLoc As Short
            Dim strFullLink As String


            ' Tags start with a four-character prefix such as "<KB>", followed by the full link,
            ' "<-KB->", the file link, "</KB/>" and the file type. For
            ' "<KB>a@kb@b<-KB->f.htm</KB/>htm", the full link is "a@kb@b". Without "<-KB->"
            ' everything after the prefix is returned.
            strFullLink = Right(vstrNode, Len(vstrNode) - 4)
            intDelimiterLoc = InStr(1, strFullLink, "<-KB->", CompareMethod.Text)
            If intDelimiterLoc > 0 Then
                strFullLink = Left(strFullLink, intDelimiterLoc - 1)
            End If
            funGetFullLink = strFullLink

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_EXTRACT_FULL_LINK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funGetFullLink")
        End Try
    End Function

    Public Function funGetFileLink(ByVal vstrNode As String) As String
        'This function returns the file link from the tag
        Try
            Dim intDelimiterPos As Short
            Dim strFileLink As String
            strFileLink = vbNullString
            intDelimiterPos = InStr(1, vstrNode, "<-KB->", CompareMethod.Text)
            ' An empty string is returned when either delimiter is missing.
            If intDelimiterPos <= 0 Then
                funGetFileLink = strFileLink
                Exit Function
            End If
            ' "<-KB->" is six characters, so Len - pos - 5 is the length after it. For
            ' "ab<-KB->f.htm</KB/>htm", pos = 3 and Len = 22, which leaves 14 characters:
            ' "f.htm</KB/>htm".
            strFileLink = Right(vstrNode, Len(vstrNode) - intDelimiterPos - 5)
            If InStr(1, strFileLink, "</KB/>", CompareMethod.Text) > 0 Then
                ' This reduces to Left(s, p - 1), where p is the position of "</KB/>". In
                ' "f.htm</KB/>htm", p = 6, giving "f.htm".
                strFileLink = Left(strFileLink, Len(strFileLink) - (Len(strFileLink) - InStr(1, strFileLink, "</KB/>", CompareMethod.Text)) - 1)
                funGetFileLink = strFileLink
            Else
                funGetFileLink = vbNullString
            End If

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_GETTING_FILE_LINK) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funGetFileLink")
        End Try
    End Function

    Public Function funGetFileType(ByVal vstrNode As String) As String
        'This function pulls the file type from the tag information
        Try
            Dim intDelimiterPos As Short

            intDelimiterPos = InStr(1, vstrNode, "</KB/>", CompareMethod.Text)
            ' Takes everything after "</KB/>": in the 22-character tag above, the delimiter starts
            ' at 14, leaving the 3 characters "htm". When "</KB/>" is absent, InStr gives 0 and
            ' the whole tag is returned.
            funGetFileType = Right(vstrNode, Len(vstrNode) - (intDelimiterPos + (Len("</KB/>") - 1)))

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_GETTING_FILE_TYPE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funGetFileType")
        End Try
    End Function

    Public Function funGetLeftFullLink(ByRef rstrFullLink As String) As String
        'This function breaks off the furthest left full link
        Try
            Dim intFullLinkDelPos As Short
            Dim strLeftFullLink As String

            intFullLinkDelPos = InStr(1, rstrFullLink, "@kb@", CompareMethod.Text)
            If intFullLinkDelPos = 0 Then
                strLeftFullLink = rstrFullLink
                rstrFullLink = vbNullString
                funGetLeftFullLink = strLeftFullLink
                Exit Function
            End If
            strLeftFullLink = Left(rstrFullLink, intFullLinkDelPos - 1)
            ' "@kb@" is four characters, so Len - pos - 3 is the length after it: 11 - 2 - 3 = 6
            ' for the example above.
            rstrFullLink = Right(rstrFullLink, Len(rstrFullLink) - intFullLinkDelPos - 3)
            funGetLeftFullLink = strLeftFullLink

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_GETTING_LEFT_SECTION) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funGetLeftFullLink")
        End Try
    End Function

    Public Sub TreeCollapse(ByVal vtvOne As System.Windows.Forms.TreeView)
        'This function collapses all nodes on the tree and the collapses the selected node if
        'it still exists on the tree
        Dim lngNodeCount As Integer
        Dim nod As System.Windows.Forms.TreeNode
        Try
            ' The tree is hidden while nodes change so the intermediate states are not drawn.
            vtvOne.Visible = False
            'Collapse all but the first node
            For lngNodeCount = 1 To vtvOne.Nodes.Count - 1
                vtvOne.Nodes(lngNodeCount).Collapse()
            Next lngNodeCount

            'Ensure that the selected node is visible
            nod = vtvOne.SelectedNode
            If (Not nod Is Nothing) Then
                nod.EnsureVisible()
            End If
            vtvOne.Visible = True

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_COLLAPSE_TREE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::TreeCollapse")
        End Try
    End Sub

    ''' <summary>
    ''' With bExpand True, every node with children under the selected node is expanded instead of
    ''' collapsed.
    ''' </summary>
    Public Sub NodeCollapse(ByVal vtvOne As System.Windows.Forms.TreeView, Optional ByRef bExpand As Boolean = False)
        'Changed this function to collapse the tree to the highest level - QCR#1104
        'This function collapses the selected node on the tree and all of its children
        Dim nod As System.Windows.Forms.TreeNode
        Try
            nod = vtvOne.SelectedNode
            If nod Is Nothing Then
                Exit Sub
            End If
            vtvOne.Visible = False

            Call NodeCollapseRecurse(nod, bExpand)

            'Ensure that the selected node is visible
            nod = vtvOne.SelectedNode
            If (Not nod Is Nothing) Then
                nod.EnsureVisible()
            End If

            vtvOne.Visible = True

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_COLLAPSE_NODE) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::TreeCollapse")
        End Try
    End Sub

    Private Sub NodeCollapseRecurse(ByRef nod As System.Windows.Forms.TreeNode, Optional ByRef bExpand As Boolean = False)
        'This Collapse function takes in a node and tree as a parameter and collapses it.
        Try
            ' Children are processed before their parent, and nodes without children are never
            ' expanded or collapsed. All errors are swallowed.
            If nod.GetNodeCount(False) > 0 Then
                Dim nodChild As System.Windows.Forms.TreeNode
                nodChild = nod.FirstNode
                Do
                    NodeCollapseRecurse(nodChild, bExpand)
                    nodChild = nodChild.NextNode
                Loop Until nodChild Is Nothing
                If bExpand = True Then
                    nod.Expand()
                Else
                    nod.Collapse()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub DeleteChildNodes(ByVal nod As System.Windows.Forms.TreeNode, ByVal vtvOne As System.Windows.Forms.TreeView)
        'Modified 03/28/01 - syntax errors due to change in variable declaration of node
        Try
            Dim nodChild As System.Windows.Forms.TreeNode
            nodChild = nod.FirstNode
            While nod.GetNodeCount(False) > 0
                ' Advancing to the next sibling before removing its predecessor keeps nodChild
                ' pointing at a node still in the tree.
                nodChild = nodChild.NextNode
                'due to a bug in the winforms Treeview control - (Work Around)
                If nod.GetNodeCount(False) = 1 Then
                    nod.FirstNode.Remove()
                End If
                nodChild.PrevNode.Remove()
            End While
        Catch ex As Exception
        End Try
    End Sub
    ''''addedfromVB6
    Public Function funReplaceCharacters(ByVal vstrValue As String) As String
        'This function replaces the special characters and characters with XML character encoding
        Try
            Dim objTasks As New CTasks

            If Not (objTasks Is Nothing) Then
                funReplaceCharacters = objTasks.ReplaceXMLCharToSpecChar(objTasks.mstrReplaceSpecialCharecters(vstrValue))
            Else
                funReplaceCharacters = vstrValue
            End If

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_REPLACE_XML_VALUES) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funReplaceCharacters")
        End Try
    End Function
    Public Function funReplaceSpecialCharacters(ByVal vstrValue As String) As String
        'This function replaces the special characters and characters with XML character encoding
        Try
            Dim objTasks As New CTasks

            If Not (objTasks Is Nothing) Then
                funReplaceSpecialCharacters = objTasks.ReplaceSpecCharToXMLChar(vstrValue)
            Else
                funReplaceSpecialCharacters = vstrValue
            End If

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_REPLACE_XML_VALUES) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::funReplaceSpecialCharacters")
        End Try
    End Function
    ''''end
    Public Sub subGetProductNode(ByVal vintProduct As Short, ByRef rtvTree As System.Windows.Forms.TreeView)
        'This function creates and populates the top-level node of the tree specified by
        'vintProduct
        Dim strTemp, strProductName As String
        Dim nodProduct As System.Windows.Forms.TreeNode
        Try
            strProductName = gckbKBs(vintProduct).Name
            ' The four-character "<KB>" prefix matches the four characters funGetFullLink strips
            ' from a tag.
            strTemp = "<KB>" & strProductName
            ' Add parent node(s) to the tree
            nodProduct = rtvTree.Nodes.Add(" ")
            With nodProduct
                .Tag = strTemp
                .Text = strProductName
                If gboolIconsPref Then
                    .ImageIndex = 2
                    .SelectedImageIndex = 2
                End If
            End With
        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_PROD_CAT) & " "
            gstrMsg = gstrMsg & ": " & ex.Message
            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::subGetProductNode ")
        End Try

    End Sub

    Public Sub Delay(ByRef HowLong As Date)
        'This function stops system processing for HowLong
        Try
            Dim EndTime As Date
            ' The OLE Automation value of HowLong is used as a number of seconds.
            EndTime = DateAdd(Microsoft.VisualBasic.DateInterval.Second, HowLong.ToOADate, Now)
            Do While EndTime > Now
                ' DoEvents lets queued UI messages, including user input, run during the wait, so
                ' other handlers may execute before Delay returns.
                Application.DoEvents()
            Loop
        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_DELAYING) & " "
            gstrMsg = gstrMsg & ": " & ex.Message

            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::Delay ")
        End Try
    End Sub

    Public Sub SyncContents()
        'This function deletes Knowledge Base entries in the Hide Variable that
        'are No Installed (i.e. no directory exists)
        Dim colAvailableProductsInAllRepositories As Collection
        Try
            Dim colHiddenProducts As Collection

            Dim intFirstColl As Short
            Dim intSecondColl As Short

            Dim objContent As KB_Utilities.CContent
            ' Variables
            Dim objKBContentRepositories As New KB_Utilities.CKBContentRepositories

            'MSKB : 1500
            If Not (objKBContentRepositories Is Nothing) Then
                colAvailableProductsInAllRepositories = objKBContentRepositories.GetAvailableProducts
            End If


            ' Get the Collection containing hidden products
            objContent = New KB_Utilities.CContent

            If Not (objContent Is Nothing) Then

                colHiddenProducts = objContent.HideKB

                'if there are no hidden Collections for this user then EXIT the function
                If colHiddenProducts Is Nothing Then
                    Exit Sub
                End If

                ' For Each product in the Hidden Products Collection
                ' check to see if it exists in the products Collection
                intFirstColl = 1
                ' Removing at intFirstColl shifts the next hidden product into the same index, so
                ' the GoTo skips the increment and that product is tested next. Count is re-read
                ' on every pass, so the shrinking collection ends the loop.
                Do While intFirstColl < (colHiddenProducts.Count + 1)
                    intSecondColl = 1
                    ' When the available-products collection is empty, this loop never runs, so no
                    ' hidden entry is removed.
                    Do While intSecondColl < (colAvailableProductsInAllRepositories.Count + 1)
                        ' Compared without case, as the tree hides them.
                        If StrComp(colHiddenProducts.Item(intFirstColl), colAvailableProductsInAllRepositories.Item(intSecondColl), CompareMethod.Text) = 0 Then Exit Do

                        ' If we exit the loop and have reached the end, then remove the product from
                        ' the Hidden Products Collection. Assuming no intervening actions were taken
                        ' by there other user while we were in this routine, then we should be in sync.

                        ' Needed to reset the end_point before testing any new product.
                        intSecondColl = intSecondColl + 1
                        ' Reaching Count + 1 means no available product matched, so the hidden
                        ' entry names a KB that is not installed.
                        If intSecondColl = (colAvailableProductsInAllRepositories.Count + 1) Then
                            colHiddenProducts.Remove(intFirstColl)
                            GoTo NextHiddenProduct
                        End If
                    Loop
                    intFirstColl = intFirstColl + 1
NextHiddenProduct:
                Loop
                ' Entries are removed only from the local collection; this assignment is what
                ' hands the pruned list back to CContent.
                objContent.HideKB = colHiddenProducts
            End If

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_SYNC_KBSELECTION) & " "
            gstrMsg = gstrMsg & ": " & ex.Message
            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::SyncContents ")
        End Try
    End Sub


    Public Function CountStrings(ByVal strSerString As String, ByVal strTarget As String) As Short
        'This function returns the number of instances of the string strTarget
        Dim intCounter As Short
        Try
            Dim intStart As Short

            intStart = 1
            intCounter = 0
            ' The search restarts one character past the start of each match, so overlapping
            ' matches are counted: "aa" occurs twice in "aaa".
            While InStr(intStart, strSerString, strTarget) <> 0
                intStart = InStr(intStart, strSerString, strTarget) + 1
                intCounter = intCounter + 1
            End While
            CountStrings = intCounter

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_RETRIEVE_STRING_QTY) & " "
            gstrMsg = gstrMsg & ": " & ex.Message
            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::CountStrings ")
        End Try

    End Function

    Public Function DynHelpCur(ByRef strDynLink As String, ByVal lngCountOfSeperator As Integer) As String
        'This function is used to  return the Dynamic Link Cursor based on the number of @Kb@ separators existing
        Try
            Dim intStart As Short
            Dim intCounter As Short
            Dim MyDynHelp As String
            Dim strDynHelpLink As String

            strDynHelpLink = strDynLink
            intStart = 1
            intCounter = 1
            ' InStr gives a position and the comparison a Boolean (-1 or 0). With Option Strict
            ' Off this And is bitwise, so position And -1 keeps the position and position And 0
            ' gives 0. The loop therefore runs while a separator is found and intCounter has not
            ' passed lngCountOfSeperator.
            While (InStr(intStart, strDynHelpLink, "@kb@") And (intCounter <= lngCountOfSeperator))
                intStart = InStr(intStart, strDynHelpLink, "@kb@") + 1
                intCounter = intCounter + 1
            End While
            ' intStart sits one past the "@" that opens the chosen separator, so intStart - 2
            ' characters keep only the text before it.
            strDynHelpLink = Left(strDynHelpLink, intStart - 2)

            ' Len - intStart - 2 characters are exactly what follows the four-character separator.
            MyDynHelp = Right((strDynLink), Len(strDynLink) - intStart - (Len("@kb@") - 2))
            strDynLink = strDynHelpLink
            DynHelpCur = MyDynHelp

        Catch ex As Exception
            gstrMsg = objResource.getString("str" & gERR_REMOVE_TRAIL_PARAMS) & " "
            gstrMsg = gstrMsg & ": " & ex.Message
            MsgBox(gstrMsg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::DynHelpCur ")
        End Try
    End Function

    Private Sub LoadBookSetInfoIntoGlobals()

        Dim colAvailableProductsInAllRepositories As Collection
        Dim colHiddenProducts As Collection

        Dim intFirstColl As Integer
        Dim intSecondColl As Integer

        Dim objContent As KB_Utilities.CContent
        Dim objKBContentRepositories As KB_Utilities.CKBContentRepositories
        Dim bProductHidden As Boolean
        Dim strAvailProduct As String
        Dim strHiddenProduct As String
        Dim strProductLocationPath As String

        Dim ObjSystemInfo As KB_Utilities.CSystemInfo
        Dim ObjTasks As CTasks
        Dim MyException As Exception
        Try
            objContent = New KB_Utilities.CContent
            objKBContentRepositories = New KB_Utilities.CKBContentRepositories()
            ObjSystemInfo = New CSystemInfo()
            ObjTasks = New CTasks()
            ' Load all available and currently hidden products
            colAvailableProductsInAllRepositories = objKBContentRepositories.GetAvailableProducts
            colHiddenProducts = objContent.HideKB
            'GlbArray of CKbuilder

            Global_Variables.gintKBs = 0
            If Not colAvailableProductsInAllRepositories Is Nothing Then
                ' For each product pulled from the registry, test to see if its hidden
                For intFirstColl = 1 To colAvailableProductsInAllRepositories.Count
                    strAvailProduct = colAvailableProductsInAllRepositories.Item(intFirstColl)
                    bProductHidden = False

                    If Not colHiddenProducts Is Nothing Then
                        For intSecondColl = 1 To colHiddenProducts.Count
                            strHiddenProduct = colHiddenProducts.Item(intSecondColl)
                            ' Text comparison makes the hide list case-insensitive, so a hidden
                            ' "abc" also hides "ABC".
                            If StrComp(strAvailProduct, strHiddenProduct, CompareMethod.Text) = 0 Then
                                bProductHidden = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not bProductHidden Then
                        'And if we again get a new product then
                        '-----------Code Added from VB6--------------------------
                        Global_Variables.gintKBs = Global_Variables.gintKBs + 1
                        ' The upper bound equals the count, so the array always has one spare
                        ' element past the last loaded KB. The loop in subLoadKBData runs 0 To
                        ' gintKBs and touches that slot.
                        ReDim Preserve Global_Variables.gckbKBs(Global_Variables.gintKBs)
                        'object array needs to be initialised for the first time
                        'hence we use this  - added as global objects are being used anywhere they are required
                        If (Global_Variables.gckbKBs(Global_Variables.gintKBs - 1) Is Nothing) Then
                            Global_Variables.gckbKBs(Global_Variables.gintKBs - 1) = New CKbuilder
                        End If
                        'store the Install Date
                        Global_Variables.gckbKBs(Global_Variables.gintKBs - 1).InstallDate = objKBContentRepositories.GetKBSelectionAddDate(strAvailProduct)

                        'Read the Product name from the registry
                        strProductLocationPath = objKBContentRepositories.GetKBLocationPath(strAvailProduct)
                        ' Name is stored after special-character replacement, while the add date
                        ' and location lookups use the raw product string.
                        Global_Variables.gckbKBs(Global_Variables.gintKBs - 1).Name = funReplaceSpecialCharacters(strAvailProduct)
                        'if they have chosen My Favorites then we have to read the product path from the user's system
                        '			 the Added date is not  captured in the registry. It takes from the xml file as it will be maintained by the KB Searchdef  utility
                        '			 It is from the xml file we will get the Add Date

                        'if not "My Favorites", path available is stored in the Registry after KB Builder Utility is run.
                        'This Product Location path is taken from the registry and is utilised for storing the Data for the Product.
                        If InStr(1, Global_Variables.gckbKBs(Global_Variables.gintKBs - 1).Name, "My Favorites", CompareMethod.Text) > 0 Then
                            'KB Favorites is uder MyDocuments
                            strProductLocationPath = ObjSystemInfo.MyDocsLocation
                            strProductLocationPath = ObjTasks.AppendBackSlash(strProductLocationPath)
                            strProductLocationPath = strProductLocationPath & "KB_Favorites\"
                        Else
                            strProductLocationPath = objKBContentRepositories.GetKBLocationPath(strAvailProduct)
                        End If
                        Global_Variables.gckbKBs(Global_Variables.gintKBs - 1).Location = strProductLocationPath
                    End If
                Next
            End If
        Catch MyException
            MsgBox(MyException.Message)
            Err.Raise(Err.Number, "KB_Tree - " & "KB_TreeFuncs::LoadBookSetInfoIntoGlobals", MyException.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when the acronym is not found or an error occurs.
    ''' </summary>
    Public Function searchincategories(ByVal bookset As CKbuilder, ByVal bookacro As String) As Integer
        'This function returns the category number in which we find "bookacro"
        Dim books() As CBook
        Dim catinfo() As CCatinfo
        Dim i, j, totcats, totacros, numofbooks, bookcatno, count, totbookcats As Integer
        Dim bookacros, categories As String()
        Dim flag As Boolean
        Try
            totcats = bookset.totalcategories
            catinfo = bookset.Categories
            flag = bookset.checkmercury

            ' When checkmercury is True, acronyms are listed under each category; otherwise each
            ' book lists its category names. Category arrays are read from index 1, and acronym
            ' and name lists from index 0.
            If flag = True Then
                'if mercury is present then directly under category he has Acro
                For i = 1 To totcats
                    totacros = catinfo(i).totbookacros
                    bookacros = catinfo(i).bookacros
                    For j = 0 To totacros - 1
                        If bookacro = bookacros(j) Then
                            searchincategories = i
                            Exit Function
                        End If
                    Next
                Next
            Else
                'if mercury is not present, then first find the Acro under book-element
                numofbooks = bookset.NumOfBooks
                books = bookset.Books
                For i = 1 To numofbooks
                    'find it
                    If bookacro = books(i).Acro Then
                        'If found, check the number of categories for that book
                        totbookcats = books(i).totalcategories
                        If totbookcats = 0 Then
                            ' A book with no categories maps to totcats - 1.
                            searchincategories = totcats - 1
                            Exit Function
                        Else
                            categories = books(i).Categories
                            'get the Category in which the book is present, and in which we have to search in.
                            For count = 1 To totcats
                                For bookcatno = 0 To totbookcats - 1
                                    ' Categories form the outer loop, so the lowest-numbered
                                    ' matching category wins, not the book's first listed one.
                                    If catinfo(count).categoryname = categories(bookcatno) Then
                                        searchincategories = count
                                        Exit Function
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::searchincategories")
        End Try
    End Function

    ''' <summary>
    ''' Books are read from index 1; an unknown acronym returns Nothing.
    ''' </summary>
    Public Function getbookname(ByVal bookacro As String, ByVal booksetno As Integer) As String
        'This function returns the book "name" from a given booksetno and its book-acro
        Dim books() As CBook
        Dim i, numofbooks As Integer
        Try
            books = gckbKBs(booksetno).Books
            numofbooks = gckbKBs(booksetno).NumOfBooks
            For i = 1 To numofbooks
                If bookacro = books(i).Acro Then
                    getbookname = books(i).Name
                    Exit Function 'found, so we dont need to search any further
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::getbookname")
        End Try
    End Function

    Public Function getacrosforlinks(ByVal tempnode As String) As String
        'This function tells the order in which acros are present in LFLs
        Dim fulllink, leftlink As String
        Try
            fulllink = funGetFullLink(tempnode)

            'Loop thru all the LFLs in the full-link
            While fulllink <> Nothing
                leftlink = funGetLeftFullLink(fulllink)
            End While
            getacrosforlinks = leftlink

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::getacrosforlinks")
        End Try
    End Function

    Public Function Getfullpath(ByVal strtag As String) As String
        'This function returns the exact path for a given link
        Try
            ' Keeps the text between "<-KB->" and "</KB/>" and prefixes gstrKBServer & "Docs\".
            ' "<KB>x<-KB->a\b.htm</KB/>htm" yields the server path plus "Docs\a\b.htm". A tag
            ' without "</KB/>" makes Left throw, which shows a message and returns Nothing.
            strtag = Left(strtag, InStr(1, strtag, "</KB/>", CompareMethod.Text) - 1)
            strtag = Right(strtag, Len(strtag) - InStr(1, strtag, "<-KB->", CompareMethod.Text) - 5)
            strtag = gstrKBServer & "Docs\" & strtag
            Getfullpath = strtag

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "KB_TreeFuncs::GetFullPath")
        End Try
    End Function
End Module
