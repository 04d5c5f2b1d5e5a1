' Holds the program-wide state and constants of the KB tree: public fields for the server and
' client paths, the Knowledge Builders found on the machine, values read from attribute.tmp and
' the tree nodes in use, plus string constants for file names, XML tag names and link markers, and
' two numbered blocks of error codes. Because they live in a module, every member is reachable
' from any code in the project without qualification, so any part may read or overwrite the
' fields. SetResource fills gstrKBServer and objResource from registry paths, so code that reads
' either must run after it.
Option Strict Off
Option Explicit On

Imports KB_Resource

Module Global_Variables
    ''' <summary>
    ''' Assigned only by SetResource, from the resource name and the client path's RC\DotNet folder;
    ''' as a module field of reference type it stays Nothing if that call fails before the
    ''' assignment.
    ''' </summary>
    Public objResource As Honeywell.International.Resources
    'private status objects - SHOULD NOT BE DECLARED PUBLIC in other modules
    'Global variables decleration
    Public gstrKBServer As String 'KB Server path
    Public gstrKBClient As String 'KB Client path
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until some code ReDims it; nothing in this module
    ''' keeps gintKBs equal to the array length, so both must be updated together.
    ''' </summary>
    Public gckbKBs() As CKbuilder ' to hold Knowledge Builders set up on the machine
    Public gintKBs As Integer ' No of Knowledge Builders set up on the machine
    Public intCurrentKB As Integer 'current KB (server) from CKBUILDERS

    Public gstrMsg As String ' to pass message to Display error common dialog
    'Global variables from attribute.tmp
    Public gstrAttrLevel As String
    Public gstrBook As String
    Public gstrLinkType As String
    Public gstrFLinkValue As String
    Public gboolIconsPref As Boolean
    Public gboolFavPref As Boolean
    Public gstrKBPref As String
    Public gstrTopicsPref As String
    Public gstrBookPath As String
    Public gstrBookmark As String
    Public gstrAttrType As String
    Public gstrHeadding As String
    Public gstrHeaddingKey As String
    Public objGlobalNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Also declared without bounds and therefore Nothing until it is sized, so indexing it before
    ''' a ReDim raises an error.
    ''' </summary>
    Public objtreenodes() As System.Windows.Forms.TreeNode
    Public gsnode As System.Windows.Forms.TreeNode
    Public gboolflag As Boolean
    Public gbbadacro As Boolean
    Public gstrcurrentfilelocation As String
    Public gbExpandTree As Boolean
    Public gblnCheckCate As Boolean
    Public objWebParent As KB_Utilities.cWebInfo
    Public Const mintWebParentValue As Integer = -1
    Public Const mintWinParentValue As Integer = 1


    ''' <summary>
    ''' Separator placed between the levels of a KB link; the help and troubleshooting constants
    ''' below are built from it at compile time, so changing it changes every link made from them.
    ''' </summary>
    Public Const gsKB_SEP As String = "@kb@" 'KBA ---> KB Tree
    Public Const gsKB_ST As String = "<KB>"
    ''' <summary>
    ''' These markers are fixed literals, so any text parsed or written with them must match
    ''' exactly, including the hyphens in gsLK_ST and the trailing slash in gsLK_END.
    ''' </summary>
    Public Const gsFV_ST As String = "<MD>"
    Public Const gsLK_ST As String = "<-KB->"
    Public Const gsLK_END As String = "</KB/>"
    ''' <summary>
    ''' Joins four levels with the separator, giving "KBT@kb@KB_Help@kb@Navigating Content".
    ''' </summary>
    Public Const gsHelpID As String = "KBT" & gsKB_SEP & "KB_Help" & gsKB_SEP & "Navigating Content"

    ''' <summary>
    ''' Same pattern with a fourth level, giving "KBT@kb@KB_Help@kb@Troubleshooting@kb@Bookset
    ''' Content Cannot be Found"; the favorites constant below differs only in the last level.
    ''' </summary>
    Public Const gsCONTENTPAGENOTFOUNDLINK As String = "KBT" & gsKB_SEP & "KB_Help" & gsKB_SEP & "Troubleshooting" & gsKB_SEP & "Bookset Content Cannot be Found"
    Public Const gsFAVPAGENOTFOUNDLINK As String = "KBT" & gsKB_SEP & "KB_Help" & gsKB_SEP & "Troubleshooting" & gsKB_SEP & "Favorites Link Not Found"

    'General Constants 
    Public Const gsDocs As String = "Docs\"
    Public Const gsSlash As String = "\"
    Public Const gsSpace As String = " "
    Public Const gsErrSP As String = ": "
    Public Const gsGreater As String = ">"
    Public Const gsLesser As String = "<"
    ''' <summary>
    ''' Bare file names with no folder, so callers must join them to a path such as gstrKBServer,
    ''' which SetResource passes through AppendBackSlash.
    ''' </summary>
    Public Const gsKBSELECTION_FILE As String = "KB_Selection.xml"
    Public Const gsKBTOC As String = "KB_TOC.xml"
    Public Const gsKBFAV As String = "KB_Favorites"
    Public Const gsKBPRINT As String = "KBPrint.kbp"
    Public Const gsKBPRINTTOC As String = "KBPrint_TOC.htm"
    Public Const gsKBCOVERPAGE As String = "KBPrint_Cover.htm"
    Public Const gsKBTOOLS As String = "Knowledge Builder Tools"
    Public Const gsCOVERPAGE As String = "CoverPage"
    Public Const gsSINGLEFILE As String = "Single File"
    Public Const gsSECTION As String = "Section"
    Public Const gsBOOK As String = "Book"
    Public Const gsSURFPRINT As String = "SurfPrint.exe"
    Public Const gsBIN As String = "Bin"
    Public Const gsAREA_DELIMITER As String = ";"
    Public Const gsALL_CONTENTS As String = "All Available Content"
    Public Const gsPDF_FILE_EXT As String = "pdf"
    ''' <summary>
    ''' The PDF and Word extensions are kept bare, with a dotted form built from each, for example
    ''' "." &amp; "pdf" gives ".pdf". The HTM, HTML and XML constants already carry the dot, so
    ''' appending to a file name takes the dotted form from each group.
    ''' </summary>
    Public Const gsPDF_DOT_WITHFILE_EXT As String = "." & gsPDF_FILE_EXT
    Public Const gsWORD_FILE_EXT As String = "doc"
    Public Const gsWORD_DOT_WITHFILE_EXT As String = "." & gsWORD_FILE_EXT
    Public Const gsHTM_FILE_EXT As String = ".htm"
    Public Const gsHTML_FILE_EXT As String = ".html"
    Public Const gsXML_FILE_EXT As String = ".xml"
    Public Const gsMY_FAVORITES As String = "My Favorites"
    Public Const gsOTHER_CAT As String = "Other Category"
    ''' <summary>
    ''' Begins with a backslash and evaluates to "\Search_Words\KB_Titles.xml", so appending it to a
    ''' folder path that already ends in a backslash yields a doubled separator.
    ''' </summary>
    Public Const gsKbTitlesPath As String = gsSlash & "Search_Words" & gsSlash & "KB_Titles.xml"
    'KB & Book  level constants
    Public Const gsKB_Platform As String = "KB_Platform"
    Public Const gsKB_Variation As String = "KB_Variation"
    Public Const gsKB_ID As String = "KB_ID"
    Public Const gsKB_Date As String = "KB_Date"
    Public Const gsKB_Category As String = "KB_Category"
    Public Const gsBook_Name As String = "Book_Name"
    Public Const gsBook_Acro As String = "Book_Acro"
    Public Const gsBook_Folder As String = "Book_Folder"
    Public Const gsBook_File As String = "Book_File"
    Public Const gsBook_Category As String = "Book_Category"
    Public Const gsCategoryName As String = "CategoryName"
    Public Const gsBookAcro As String = "BookAcro"
    ''' <summary>
    ''' Evaluates to "My Favorites\". The next constant gives "KB_Favorites\" by repeating the text
    ''' of gsKBFAV rather than building on it, so the two must be kept in step by hand.
    ''' </summary>
    Public Const gsMY_FAVORITES_SLASH As String = gsMY_FAVORITES & gsSlash
    Public Const gsFAVORITES_FOLDER = "KB_Favorites" & gsSlash
    'KB Book level Category Constants
    Public Const gsKBBOOKCATEGORIES_FILE As String = "KB_BookCategories.xml"
    Public Const gsBOOK_SETCATEGORIES As String = "BookSet_Categories"
    Public Const gsCurrentNode As String = "CurrentNode"
    Public Const gsPREVIOUSNODE As String = "PreviousNode"
    Public Const gsNEXTNODE As String = "NextNode"


    'ERROR HANDLING section begin
    Public Const gsCollapse As String = "Collapse"
    Public Const gsExpand As String = "Expand"
    Public Const gsALL As String = "All"
    Public Const gsRC_DOTNET_DIR As String = "RC\DotNet"

    Public Const gintH3 As Short = 3
    Public Const gintH4 As Short = 4
    ''' <summary>
    ''' 9 is the Visual Basic runtime number for Subscript out of range, so this can be compared
    ''' with Err.Number after an array index falls outside its bounds.
    ''' </summary>
    Public Const gERR_SUBSCRIPT_OUT_OF_RANGE As Short = 9

    '*****error code for LOAD event*********
    Public Const gERR_BASE As Integer = 2501
    Public Const gERR_LOADRESOURCEFILE = gERR_BASE + 1
    Public Const gERR_KBUTILITES_NOT_INSTALLED As Integer = gERR_BASE + 2
    Public Const gERR_GETTING_BOOKNAME As Integer = gERR_BASE + 7
    Public Const gERR_SETTING_BOOKNAME As Integer = gERR_BASE + 8
    Public Const gERR_GETTING_BOOKACRO As Integer = gERR_BASE + 9
    Public Const gERR_SETTING_BOOKACRO As Integer = gERR_BASE + 10
    Public Const gERR_GETTING_BOOKFOLDER As Integer = gERR_BASE + 11
    Public Const gERR_SETTING_BOOKFOLDER As Integer = gERR_BASE + 12
    Public Const gERR_GETTING_BOOKFILE As Integer = gERR_BASE + 13
    Public Const gERR_SETTING_BOOKFILE As Integer = gERR_BASE + 14
    Public Const gERR_GETTING_BOOKCATEGORIES As Integer = gERR_BASE + 15
    Public Const gERR_SETTING_BOOKCATEGORIES As Integer = gERR_BASE + 16
    Public Const gERR_GETTING_BOOKSTATUS As Integer = gERR_BASE + 17
    Public Const gERR_SETTING_BOOKSTATUS As Integer = gERR_BASE + 18
    Public Const gERR_GETTING_BOOKID As Integer = gERR_BASE + 19
    Public Const gERR_SETTING_BOOKID As Integer = gERR_BASE + 20
    Public Const gERR_GETTING_BOOKFILETYPE As Integer = gERR_BASE + 21
    Public Const gERR_SETTING_BOOKFILETYPE As Integer = gERR_BASE + 22
    Public Const gERR_GETTING_BOOKSUBNODESTATUS As Integer = gERR_BASE + 23
    Public Const gERR_SETTING_BOOKSUBNODESTATUS As Integer = gERR_BASE + 24
    Public Const gERR_INITIALIZE_BOOKCLASS As Integer = gERR_BASE + 25
    Public Const gERR_GETTING_BOOKSETNAME As Integer = gERR_BASE + 26
    Public Const gERR_SETTING_BOOKSETNAME As Integer = gERR_BASE + 27
    Public Const gERR_GETTING_KBLOCATION As Integer = gERR_BASE + 28
    Public Const gERR_SETTING_KBLOCATION As Integer = gERR_BASE + 29
    Public Const gERR_GETTING_KBPLATFORM As Integer = gERR_BASE + 30
    Public Const gERR_SETTING_KBPLATFORM As Integer = gERR_BASE + 31
    Public Const gERR_GETTING_KBVARIATION As Integer = gERR_BASE + 32
    Public Const gERR_SETTING_KBVARIATION As Integer = gERR_BASE + 33
    Public Const gERR_GETTING_KBID As Integer = gERR_BASE + 34
    Public Const gERR_SETTING_KBID As Integer = gERR_BASE + 35
    Public Const gERR_GETTING_KBIS_DATE As Integer = gERR_BASE + 36
    Public Const gERR_SETTING_KBIS_DATE As Integer = gERR_BASE + 37
    Public Const gERR_GETTING_KBBUILD_DATE As Integer = gERR_BASE + 38
    Public Const gERR_SETTING_KBBUILD_DATE As Integer = gERR_BASE + 39
    Public Const gERR_GETTING_KB_CATS As Integer = gERR_BASE + 40
    Public Const gERR_SETTING_KB_CATS As Integer = gERR_BASE + 41
    Public Const gERR_GETTING_KB_BOOK_LIST As Integer = gERR_BASE + 42
    Public Const gERR_SETTING_KB_BOOK_LIST As Integer = gERR_BASE + 43
    Public Const gERR_GETTING_KB_BOOK_COUNT As Integer = gERR_BASE + 44
    Public Const gERR_SETTING_KB_BOOK_COUNT As Integer = gERR_BASE + 45
    Public Const gERR_LOADING_KB_CONTENTS As Integer = gERR_BASE + 46
    Public Const gERR_GETTING_KB_CAT_STATUS As Integer = gERR_BASE + 47
    Public Const gERR_INIT_PROPERTY As Integer = gERR_BASE + 48
    Public Const gERR_GETTING_BOOKMARK As Integer = gERR_BASE + 49
    Public Const gERR_EXTRACT_FULL_LINK As Integer = gERR_BASE + 50
    Public Const gERR_GETTING_FILE_LINK As Integer = gERR_BASE + 51
    Public Const gERR_GETTING_FILE_TYPE As Integer = gERR_BASE + 52
    Public Const gERR_GETTING_LEFT_SECTION As Integer = gERR_BASE + 53
    Public Const gERR_COLLAPSE_TREE As Integer = gERR_BASE + 55
    Public Const gERR_COLLAPSE_NODE As Integer = gERR_BASE + 56
    Public Const gERR_REPLACE_XML_VALUES As Integer = gERR_BASE + 57
    Public Const gERR_LOADING_RES As Integer = gERR_BASE + 58
    Public Const gERR_RIGHT_MENU As Integer = gERR_BASE + 59
    Public Const gERR_RESIZE As Integer = gERR_BASE + 60
    Public Const gERR_LOADING_CONTENT_CATS As Integer = gERR_BASE + 61
    Public Const gERR_TREE_BASED_ON_CATS As Integer = gERR_BASE + 62
    Public Const gERR_INITIAL_LOAD As Integer = gERR_BASE + 63
    Public Const gERR_CONTENTS_INTO_TREE As Integer = gERR_BASE + 64
    Public Const gERR_KB_CATS_INTO_TREE As Integer = gERR_BASE + 65
    Public Const gERR_PROD_CAT As Integer = gERR_BASE + 66
    Public Const gERR_SETTING_PROD_CAT As Integer = gERR_BASE + 67
    Public Const gERR_DELAYING As Integer = gERR_BASE + 68
    Public Const gERR_SYNC_KBSELECTION As Integer = gERR_BASE + 69
    Public Const gERR_ERROR_PRINTING As Integer = gERR_BASE + 70
    Public Const gERR_RETRIEVE_STRING_QTY As Integer = gERR_BASE + 71
    Public Const gERR_REMOVE_TRAIL_PARAMS As Integer = gERR_BASE + 72
    ''' <summary>
    ''' Highest code in the load block: 2501 + 73 = 2574, well below the 7001 base of the next
    ''' block, so the two ranges cannot overlap.
    ''' </summary>
    Public Const gERR_LOADING_NODES_UNDER_BOOK As Integer = gERR_BASE + 73

    '**************Error for KB_Tree.frm***************
    Public Const gERR_NEW_BASE As Short = 7001
    ' update to have a separate Const for Close All (CLOSEALL) because we changed message to Msgbox
    Public Const gERR_CLOSE_ALL As Integer = gERR_NEW_BASE + 40 ' to sync with the current numbering given in the spec
    Public Const gERR_PRINT As Integer = gERR_NEW_BASE + 1
    Public Const gERR_CURRENT_NODE As Integer = gERR_NEW_BASE + 2
    Public Const gERR_COMPLETE_SECTION As Integer = gERR_NEW_BASE + 3
    Public Const gERR_ENTIRE_BOOK As Integer = gERR_NEW_BASE + 4
    Public Const gERR_ADDTOFAV As Integer = gERR_NEW_BASE + 5
    Public Const gERR_COPYREFLINK As Integer = gERR_NEW_BASE + 6
    Public Const gERR_HELP As Integer = gERR_NEW_BASE + 7
    Public Const gERR_NO_BOOKS_IN_CAT As Integer = gERR_NEW_BASE + 12
    Public Const gERR_LOADING As Integer = gERR_NEW_BASE + 13
    Public Const gERR_CONTENT_ONLY As Integer = gERR_NEW_BASE + 14
    Public Const gERR_PROPERTIES_SAVED As Integer = gERR_NEW_BASE + 15
    Public Const gERR_INITIALIZING_USER_CONTROL As Integer = gERR_NEW_BASE + 16
    Public Const gERR_SCROLLING_GRID As Integer = gERR_NEW_BASE + 17
    Public Const gERR_UPDATING_FLEXGRID As Integer = gERR_NEW_BASE + 18
    Public Const gERR_MOVING_CHECKBOX As Integer = gERR_NEW_BASE + 19
    Public Const gERR_WHILE_SAVING_PROPS As Integer = gERR_NEW_BASE + 20
    Public Const gERR_READING_PROPS As Integer = gERR_NEW_BASE + 21
    Public Const gERR_PRINTED_FROM_KB As Integer = gERR_NEW_BASE + 22
    Public Const gERR_SET_CV_SP As Integer = gERR_NEW_BASE + 23
    Public Const gERR_CONTENT_CAT_SHOW As Integer = gERR_NEW_BASE + 24
    Public Const gERR_SAVE_SETTINGS As Integer = gERR_NEW_BASE + 25
    Public Const gERR_ALAILABLE_BOOKSETS As Integer = gERR_NEW_BASE + 26
    Public Const gERR_LOADING_BOOKS_CONTS As Integer = gERR_NEW_BASE + 27
    Public Const gERR_PAGE_NOT_FOUND As Integer = gERR_NEW_BASE + 28
    Public Const gERR_FULL_LINK_NOT_FOUND As Integer = gERR_NEW_BASE + 29
    Public Const gERR_ERROR_PRINTING_CUR_NODE As Integer = gERR_NEW_BASE + 30
    Public Const gERR_ERROR_PRINTING_SECTION As Integer = gERR_NEW_BASE + 31
    Public Const gERR_ERROR_PRINTING_BOOK As Integer = gERR_NEW_BASE + 32
    Public Const gERR_KBTOC_PROBLEM As Integer = gERR_NEW_BASE + 33
    Public Const gERR_BOOKSET_NAME As Integer = gERR_NEW_BASE + 34
    Public Const gERR_IS_MODIFY As Integer = gERR_NEW_BASE + 35
    Public Const gERR_ATLEAST_ONE_BOOK As Integer = gERR_NEW_BASE + 36
    Public Const gERR_NO_DEFAULT_PRINTER As Integer = gERR_NEW_BASE + 37
    Public Const gMSG_ONLY_HTM_XMLPRINTED As Integer = gERR_NEW_BASE + 38
    Public Const gMSG_ONLY_HTM_XML_NO As Integer = gERR_NEW_BASE + 39
    Public Const gMSG_PAGE_NOT_CONTENTS As Integer = gERR_NEW_BASE + 40
    Public Const gMSG_CANT_PRINT_DOC_FILE As Integer = gERR_NEW_BASE + 42


    ' Set resource file
    Public Sub SetResource()
        Dim objReg As KB_Utilities.CRegistry
        Dim objTasks As KB_GeneralTasks.CTasks
        Dim mobjRegistry As KB_Utilities.CHKLMKBuilder
        Dim strKBuilderPath As String
        Try
            objReg = New KB_Utilities.CRegistry
            objTasks = New KB_GeneralTasks.CTasks
            'Set the Common KB Servers
            If Not objReg Is Nothing Then
                ' The raw path is stored first and then replaced by the AppendBackSlash result, so
                ' gstrKBServer keeps the raw value if the second call throws.
                gstrKBServer = objReg.GetKBServer()
                gstrKBServer = objTasks.AppendBackSlash(gstrKBServer)
            End If

            mobjRegistry = New KB_Utilities.CHKLMKBuilder
            ' ClientPath is read after the server path, so a failure there still leaves
            ' gstrKBServer set while objResource stays unassigned.
            strKBuilderPath = mobjRegistry.ClientPath
            ' ClientPath is joined to "RC\DotNet" with no separator added, so the folder resolves
            ' only when ClientPath already ends in a backslash, for example a path ending "KB\"
            ' gives "KB\RC\DotNet".
            objResource = New Honeywell.International.Resources("KB_TreeWCL", strKBuilderPath & gsRC_DOTNET_DIR)

            ' Clearing the local references releases the helper objects; after this the module
            ' keeps only gstrKBServer and objResource.
            mobjRegistry = Nothing
            objReg = Nothing
            objTasks = Nothing

        Catch ex As Exception
            ' Any failure, including one from a constructor, is shown in a critical message box
            ' and not rethrown, so callers carry on with whatever gstrKBServer and objResource
            ' held at that point.
            MsgBox("KB_Tree:Global_Variables" & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Module
