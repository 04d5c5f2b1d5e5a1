' Holds the shared constants, global flags, Win32 declarations and helper routines used across the
' favorites control. The two display settings are read and written through CFavorites and
' CContent, whose Hide flags store the opposite of the ShowIcons and ShowFavInContentsView
' settings. Error reporting runs through GNShowErrorMessage: it saves Err, looks up resource text
' with GNGetResString, restores Err, and then shows the combined message. Resource text is looked
' up through objResource, which only SetResource assigns, so SetResource has to run before any
' gIDS_ or gERR_ number can be turned into text. The XML entity helpers delegate to
' KB_GeneralTasks.CTasks, and IsValidDocName uses GNGetSpecialCharPos to reject names.
Option Strict Off
Option Explicit On
Imports KB_Utilities



Module KBFav_General

    Public Const gAPI_TRUE As Short = 1
    ''' <summary>
    ''' Window message number passed to SendMessage; a wParam of 0 suspends redrawing of the target
    ''' window and a nonzero wParam resumes it.
    ''' </summary>
    Public Const WM_SETREDRAW As Integer = 11

    'Flag for checking whether any favorite link is added on the Favorite
    'tree
    Public gbFavoritesAdded As Boolean

    'fiture that look for first occour of the active link
    'when selecting from alink.
    Public gbFirstOccurence As Boolean = False
    Public gbNavigatePage As Boolean = True

    'This structure identifies the ability to pass classes between projects.
    Private Structure GUID
        Dim Data1 As Int32
        Dim Data2 As Short
        Dim Data3 As Short
        ''' <summary>
        ''' VBFixedArray(7) describes an 8-element array with bounds 0 to 7, but it only affects
        ''' marshaling, so the array stays Nothing until Initialize allocates it.
        ''' </summary>
        <VBFixedArray(7)> Public Data4() As Byte

        Public Sub Initialize()
            ' Upper bound 7 gives 8 bytes, the same size the attribute declares.
            ReDim Data4(7)
        End Sub
    End Structure

    Private Const GUID_OK As Int32 = 0

    'Structure declration used to hold the X and Y cursor coordinates
    Public Structure POINTAPI
        ''' <summary>
        ''' Integer is 32-bit, which matches the LONG fields that GetCursorPos writes.
        ''' </summary>
        Dim X As Integer 'X Member of the structure
        Dim Y As Integer 'Y member of the structure
    End Structure
    'KBCC resource Strings
    'Resource string base                    7501
    Public Const gIDS_BASE As Short = 7501

    'Operation menu
    Public Const gIDS_ADD As Integer = 7501
    ''' <summary>
    ''' Each gIDS_ value is turned into the resource key "str" plus the number by GNGetResString, so
    ''' 7502 reads "str7502". The values start at gIDS_BASE.
    ''' </summary>
    Public Const gIDS_DELETE As Integer = 7502
    Public Const gIDS_RENAME As Integer = 7503
    Public Const gIDS_ORGANIZE As Integer = 7504

    'Control Popup menu item defined here as resource string for locale Support
    Public Const gIDS_PROMOTE As Integer = 7505
    Public Const gIDS_DEMOTE As Integer = 7506
    Public Const gIDS_MOVEUP As Integer = 7507
    Public Const gIDS_MOVEDOWN As Integer = 7508
    Public Const gIDS_SHOW_ICONS As Integer = 7509
    Public Const gIDS_SHOW_FAV_CV As Integer = 7510
    Public Const gIDS_SEL_DOC_TO_ADD As Integer = 7511

    'Document name for add/rename dialog
    Public Const gIDS_LINK_TO_CUR_LOC As Integer = 7512
    Public Const gIDS_MOVE_TO_LOCAL_FAV_LOC As Integer = 7513
    Public Const gIDS_BROWSE As Integer = 7514
    Public Const gIDS_NAME_DOC As Integer = 7515
    Public Const gIDS_USE_SOURCE_DOC_NAME As Integer = 7516
    Public Const gIDS_RENAME_DOC As Integer = 7517
    Public Const gIDS_ADD_DOC As Integer = 7518

    'Add document options
    Public Const gIDS_WITHIN_CUR_SEL As Integer = 7519
    Public Const gIDS_SAME_LEVEL_CUR_SEL As Integer = 7520
    Public Const gIDS_ROOT_OF_FAV As Integer = 7521

    'Control caption
    Public Const gIDS_KB_FAV_MANAGEMENT As Integer = 7522

    'String resource to define the 'OK' and 'Cancel' button
    Public Const gIDS_OK As Integer = 7523
    Public Const gIDS_CANCEL As Integer = 7524

    'String resource for new and rename dialog
    Public Const gIDS_NEW_NAME As Integer = 7525
    Public Const gIDS_RENAME_NODE As Integer = 7526
    Public Const gIDS_DEL_CUR_NODE As Integer = 7527
    Public Const gIDS_ALL_SUP_FILES As Integer = 7528

    Public Const gIDS_FAV As Integer = 7529
    Public Const gIDS_LOCATE As Integer = 7530

    'String resource for Keyword control 
    Public Const gIDS_SEARCHKW As Integer = 7531
    Public Const gIDS_ENTERKW As Integer = 7532
    Public Const gIDS_ADDKW As Integer = 7533
    Public Const gIDS_DELETEKW As Integer = 7534
    Public Const gIDS_CANCELKW As Integer = 7535
    Public Const gIDS_ASSIGNKW As Integer = 7536
    ''' <summary>
    ''' The numbering jumps here from 7536 to 7542 and then to 7560, so these keys must exist under
    ''' exactly these numbers in the resource file.
    ''' </summary>
    Public Const gIDS_FAV_FULL_LINK As Integer = 7542
    Public Const gIDS_RESTART_KB As Integer = 7560

    Public Const mintWebParentValue As Integer = -1
    Public Const mintWinParentValue As Integer = 1

    Public objWebParent As cWebInfo


    ''' <summary>
    ''' Error numbers start at gERR_BASE and also serve as resource IDs: GNShowErrorMessage looks up
    ''' their text, and IsValidDocName adds vbObjectError to them before raising.
    ''' </summary>
    Public Const gERR_BASE As Short = 3001
    Public Const gERR_READ_REGISTRY As Integer = 3001
    Public Const gERR_WRITE_REGISTRY As Integer = 3002
    Public Const gERR_INIT_CONTROL As Integer = 3003
    Public Const gERR_CLEAN_INTERNAL_MEM As Integer = 3006
    Public Const gERR_INIT_INTERNAL_MEM As Integer = 3007
    Public Const gERR_KB_FAV_LOCATION As Integer = 3008
    Public Const gERR_LOAD_KBTOC As Integer = 3009
    Public Const gERR_LOAD_CHILD_NODE As Integer = 3010
    Public Const gERR_UPDATING_NODE_DATA As Integer = 3011
    Public Const gERR_PROMOTING_NODE As Integer = 3012
    Public Const gERR_DEMOTING_NODE As Integer = 3013
    Public Const gERR_MOVING_UP As Integer = 3014
    Public Const gERR_MOVING_DOWN As Integer = 3015
    Public Const gERR_UPDATE_UI_OBJECTS As Integer = 3016
    Public Const gERR_ADD_NODE As Integer = 3017
    ''' <summary>
    ''' The resource text for this number contains a "%s" that IsValidDocName replaces with the
    ''' rejected character.
    ''' </summary>
    Public Const gERR_INV_CHARS As Integer = 3018
    Public Const gERR_RENAME_NODE As Integer = 3019
    Public Const gERR_DELETE_NODE As Integer = 3020
    Public Const gERR_IDENTIFY_SEL_NODE As Integer = 3021
    Public Const gERR_EXPAND_NODE As Integer = 3022
    Public Const gERR_CHANGING_FONT As Integer = 3023
    Public Const gERR_CHANGING_COLOR As Integer = 3024
    Public Const gERR_RESIZING As Integer = 3025
    Public Const gERR_SET_SHOW_ICON As Integer = 3026
    Public Const gERR_APPLY_NEW_SETTINGS As Integer = 3027
    Public Const gERR_REFRESH_FAV_TREE As Integer = 3028
    Public Const gERR_NO_FILES_SELECTED As Integer = 3029
    Public Const gERR_INV_FILE As Integer = 3030
    Public Const gERR_INV_DOC_NAME As Integer = 3031
    Public Const gERR_VALIDATE_DATA As Integer = 3032
    Public Const gERR_LOAD_BOOK_XML As Integer = 3033
    Public Const gERR_COPY_TO_CLIPBOARD As Integer = 3034
    Public Const gERR_INV_SERVER_PATH As Integer = 3035
    Public Const gERR_SHOW_HELPFILE As Integer = 3036
    Public Const gERR_DOCUMENT_NAME_EXIST As Integer = 3037
    Public Const gERR_NO_KB_TOC As Integer = 3038
    Public Const gERR_FILE_TYPE_NOT_SUPPORTED As Integer = 3039
    Public Const gERR_NO_BOOK_FILE As Integer = 3040
    Public Const gERR_COPYING_FILE As Integer = 3041
    ''' <summary>
    ''' IsValidDocName raises this number when a name contains one of the five XML entity strings,
    ''' and appends the list of entities to its text.
    ''' </summary>
    Public Const gERR_SPC_CHARS As Integer = 3042
    Public Const gERR_IS_MODIFIED As Integer = 3043
    'KB Fav constand error numbers
    Public Const gERR_EXPANDTREE As Integer = 3044
    Public Const gERR_GETLEFTFULLLINK As Integer = 3045
    Public Const gERR_GETLASTSIBLINGINDEX As Integer = 3046
    Public Const gERR_GETNODELEVEL As Integer = 3047
    Public Const gERR_GETIMAGEINDEX As Integer = 3048
    Public Const gERR_TVFAVAFTERSELECT As Integer = 3049
    Public Const gERR_RELOADTOCXML As Integer = 3050
    Public Const gERR_LOADKBTOC As Integer = 3051
    Public Const gERR_GETBOOKOBJECT As Integer = 3052
    Public Const gERR_GETHEADINGOBJECT As Integer = 3053
    Public Const gERR_GETH1H2H3QUERY As Integer = 3054
    Public Const gERR_GETNEWBOOKADDED As Integer = 3055
    Public Const gERR_GETNEWHEADINGADDED As Integer = 3056
    Public Const gERR_GETCOMPLETEACRO As Integer = 3057
    Public Const gERR_GETBOOKDATA As Integer = 3058
    Public Const gERR_GETBOOKACRO As Integer = 3059
    Public Const gERR_GETBOOKFILE As Integer = 3060
    Public Const gERR_GETBOOKFILETYPE As Integer = 3061
    Public Const gERR_GETBOOKDATAFROMBOOKXML As Integer = 3062
    Public Const gERR_GETFILEFROMBOOKXML As Integer = 3063
    Public Const gERR_GETFILETYPEFROMBOOKXML As Integer = 3064
    Public Const gERR_ISUNIQUE As Integer = 3065
    'menu errors
    Public Const gERR_MNUCOPYREFERENCELINK_POPUP As Integer = 3066
    Public Const gERR_MNUHELP_POPUP As Integer = 3067

    Public Const gERR_TVFAV_MOUSEDOWNEVENT As Integer = 3068
    Public Const gERR_USER_CTRL_INITIALIZE As Integer = 3069

    Public Const gERR_SHOWICONS As Integer = 3070

    Public Const gERR_SHOWINCONTENTVIEW As Integer = 3071

    'Form frmadddoc
    Public Const gERR_BROWSERDOC As Integer = 3072
    Public Const gERR_SETDOCNAME As Integer = 3073
    Public Const gERR_GETFILENAME As Integer = 3074
    Public Const gERR_CMDBROWSE_CLICK As Integer = 3075
    Public Const gERR_CMDCANCEL_CLICK As Integer = 3076
    Public Const gERR_CMDOK_CLICK As Integer = 3077

    'Form frmaddnode
    Public Const gERR_FRMADDNODE_KEYDOWN As Integer = 3078

    'Form FAV keyword
    Public Const gERR_LSTKW_SELINDEXCHANGED As Integer = 3079
    Public Const gERR_OPTRENAMEDOC_CHECKEDCHANGED As Integer = 3080
    Public Const gERR_OPTSRCDOCNAME_CHECKEDCHANGED As Integer = 3081

    Public Const gERR_SHOWADDDIALOG As Integer = 3082
    Public Const gERR_GETDOCUMENTNAME As Integer = 3083
    Public Const gERR_GETADDDOCUMENTTO As Integer = 3084

    Public Const gERR_LOADED As Integer = 3085
    Public Const gERR_BSETCONTROLINFO As Integer = 3086
    Public Const gERR_ANCHORE As Integer = 3087
    Public Const gERR_PREVCX As Integer = 3088
    Public Const gERR_PREVCY As Integer = 3089
    Public Const gERR_MINWIDTH As Integer = 3090
    Public Const gERR_MINHEIGHT As Integer = 3091
    Public Const gERR_ADJUSTCONTROLS As Integer = 3092

    Public Const gERR_GET_SHOW_ICON As Integer = 3093

    Public Const gERR_CMDLOCATE_CLK As Integer = 3094

    Public Const gERR_TVFAV_MMOVEEVENT As Integer = 3095

    Public Const gERR_CKB_FAV_PAINT As Integer = 3096
    Public Const gERR_REDRAW As Integer = 3097
    Public Const gERR_ASSIGNIMAGETOTREE As Integer = 3098
    Public Const gERR_GETFAVBOOKPATH As Integer = 3099
    Public Const gERR_GETFAVKBTOCPATH As Integer = 3100
    Public Const gERR_DOCUMENT_NAME_EXIST_ISUNIQUE As Integer = 3101

    Public Const gERR_GETNAME As Integer = 3102
    Public Const gERR_SETNAME As Integer = 3103
    Public Const gERR_GETACRO As Integer = 3104
    Public Const gERR_SETACRO As Integer = 3105
    Public Const gERR_GETFILE As Integer = 3106
    Public Const gERR_SETFILE As Integer = 3107
    Public Const gERR_GETFILETYPE As Integer = 3108
    Public Const gERR_SETFILETYPE As Integer = 3109
    Public Const gERR_GETHEADINGNAME As Integer = 3110
    Public Const gERR_SETHEADINGNAME As Integer = 3111
    Public Const gERR_GETHEADINGLEVEL As Integer = 3112
    Public Const gERR_sETHEADINGLEVEL As Integer = 3113
    Public Const gERR_GETHEADINGFILE As Integer = 3114
    Public Const gERR_SETHEADINGFILE As Integer = 3115
    Public Const gERR_GETHEADINGFILETYPE As Integer = 3116
    Public Const gERR_SETHEADINGFILETYPE As Integer = 3117
    Public Const gERR_GETHEADINGBOOKMARK As Integer = 3118
    Public Const gERR_SETHEADINGBOOKMARK As Integer = 3119

    ''' <summary>
    ''' Although it is named like a string ID, it sits in the error number range; GNGetResString
    ''' treats both kinds the same way.
    ''' </summary>
    Public Const gIDS_MSWORD_NOT_INSTALLED As Integer = 3120

    Public Const glngWITHIN_CUR_SEL As Integer = 1
    Public Const glngSAME_LEVEL As Integer = 2
    Public Const glngROOT_FAV As Integer = 3


    Public Const gsBOOK As String = "Book"
    Public Const gsH1_LEVEL As String = "H1"
    Public Const gsH2_LEVEL As String = "H2"
    Public Const gsH3_LEVEL As String = "H3"

    ''' <summary>
    ''' Index of the root node, fixed at 0.
    ''' </summary>
    Public Const glngROOT_NODE_INDEX As Integer = 0

    ''' <summary>
    ''' Any name containing this character fails IsValidDocName; for example, "Notes.txt" is
    ''' rejected.
    ''' </summary>
    Public Const gsINV_DOC_CHARS As String = "."
    ''' <summary>
    ''' Placeholder inside resource text that is replaced at run time, as IsValidDocName does for
    ''' gERR_INV_CHARS.
    ''' </summary>
    Public Const gsSTRING_PLACE_HOLDER As String = "%s"
    Public Const gsDIR_SEPARATER_BS As String = "\"
    Public Const gsDIR_SEPARATER_FS As String = "/"
    Public Const gsDIR_COLON As String = ":"
    ''' <summary>
    ''' GNShowErrorMessage returns this value when it fails before the message box is shown.
    ''' </summary>
    Public Const giNOTHING As Integer = -1

    ''' <summary>
    ''' GNGetSpecialCharPos checks these five entities in this order: amp, lt, gt, quot and then
    ''' apos.
    ''' </summary>
    Public Const gsXML_AMP As String = "&amp;"
    Public Const gsXML_LT As String = "&lt;"
    Public Const gsXML_GT As String = "&gt;"
    Public Const gsXML_QUOTE As String = "&quot;"
    Public Const gsXML_APOS As String = "&apos;"

    ''' <summary>
    ''' Image indices for tree nodes: 0 for a book, 1 to 3 for heading levels H1 to H3, and 4 for
    ''' the selected image.
    ''' </summary>
    Public Const glngBOOK_IMG As Integer = 0
    Public Const glngH1_IMG As Integer = 1
    Public Const glngH2_IMG As Integer = 2
    Public Const glngH3_IMG As Integer = 3
    Public Const glngSELECTED_IMG As Integer = 4

    'error structure to save the effor/error thrown asynchronoulsly.

    Private mlngErrNumer As Integer
    ''' <summary>
    ''' Along with mlngErrNumer, these fields hold one copy of Err between GNSaveErrorObject and
    ''' GNRestoreErrorObject. There is a single slot, so a second save overwrites the first.
    ''' </summary>
    Private msErrDesc As String
    Private msErrSource As String

    Private msErrHelpFile As String
    Private msErrHelpContext As Integer

    ''' <summary>
    ''' Module-wide and rebuilt on each GNShowErrorMessage call; it keeps the last message shown.
    ''' </summary>
    Public gsMsg As String 'Use this to display error dialog

    Public Const gs_NEW_DELIMETER As String = "@kb@"


    'Name of the kbtoc file
    Public Const gsKB_TOCXML As String = "KB_TOC.xml"

    Public Const gsBMARKSTART As String = "#"


    ''' <summary>
    ''' Setting names matched by GNbReadRegistry and GNSaveRegistry; any other name is ignored.
    ''' </summary>
    Public Const gsPROP_SHOWICONS As String = "ShowIcons"
    Public Const gsPROP_SHOWFAVINCONTVIEW As String = "ShowFavInContentsView"


    Public Const gsMY_FAVORITES As String = "My Favorites"

    ''' <summary>
    ''' Relative folder appended directly to the client path in SetResource to locate the resource
    ''' files.
    ''' </summary>
    Public Const gsRC_DOTNET_DIR As String = "RC\DotNet"

    ''' <summary>
    ''' Assigned only in SetResource. GNGetResString calls getString on it, so it has to be set
    ''' first.
    ''' </summary>
    Public objResource As Honeywell.International.Resources

    Public gSearchWords As String


    ''' <summary>
    ''' Writes the cursor position in screen coordinates into lpPoint and returns nonzero on
    ''' success.
    ''' </summary>
    Public Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpvDest As Object, ByRef lpvSource As Int32, ByVal cbCopy As Integer)
    ''' <summary>
    ''' ANSI SendMessage with 32-bit arguments, suited to messages such as WM_SETREDRAW that pass
    ''' plain integers.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Int32, ByVal Msg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    ''' <summary>
    ''' Guid.ToString() returns the 36-character form: 32 hex digits in groups of 8-4-4-4-12
    ''' separated by hyphens. Each call yields a new key.
    ''' </summary>
    Public Function CreateGUIDKey() As String

        Try
            ''========================================================================="
            ' This Function get the new GUID and return short string representation of  
            ' the GUID.                                                       
            ''========================================================================="
            ' For Each new Key entry, create a new GUID and associate that with the
            ' property and return.
            CreateGUIDKey = System.Guid.NewGuid.ToString()
        Catch excep As Exception
            ' The return value is never assigned on this path, so the function returns Nothing
            ' after the message box.
            MsgBox(Err.Description, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::CreateGUIDKey")
        End Try

    End Function

    ''' <summary>
    ''' Values come from CFavorites and CContent properties. ShowIcons and ShowFavInContentsView are
    ''' stored inverted as HideIcons and HideFavorites, so they are negated on read. Names other
    ''' than the two gsPROP_ keys leave rvRetValue untouched.
    ''' </summary>
    Public Function GNbReadRegistry(ByVal sSetting As String, ByRef rvRetValue As Object) As Boolean

        ' Both objects are created on each call, although each setting reads only one of them.
        Dim objFavorite As CFavorites
        Dim objContent As CContent

        Try

            'Initialize the favorite object
            objFavorite = New CFavorites()

            objContent = New CContent()
            'Get the value from the file system for the requestsed setting
            'hard code the case here -- so the function can take any value
            GNbReadRegistry = True

            ' The result is set to True before the Select, so a key that is found returns True.
            ' Only Case Else or a throw in either constructor leaves it False, because a throw
            ' while reading a property still returns the True already assigned.
            Select Case sSetting

                Case gsPROP_SHOWICONS

                    ' The stored flag is inverted on read: HideIcons = False gives rvRetValue =
                    ' True.
                    rvRetValue = Not objFavorite.HideIcons

                Case gsPROP_SHOWFAVINCONTVIEW

                    rvRetValue = Not objContent.HideFavorites
                Case Else

                    GNbReadRegistry = False
            End Select

        Catch excep As Exception

            ' The error is shown but not raised again, so the caller only sees the Boolean result.
            GNShowErrorMessage(gERR_READ_REGISTRY, _
                                "KBFav_General::GNbReadRegistry", _
                                MsgBoxStyle.Information)

        End Try


    End Function

    ''' <summary>
    ''' ShowIcons and ShowFavInContentsView are negated before being stored as HideIcons and
    ''' HideFavorites, so vValue should be a Boolean. Unknown setting names are ignored silently.
    ''' </summary>
    Public Sub GNSaveRegistry(ByVal sSetting As String, ByVal vValue As Object)
        Dim objContent As CContent
        Dim objFavorite As CFavorites


        Try
            objFavorite = New CFavorites()
            objContent = New CContent()

            'Get the value from the file system for the requestsed setting
            'hard code the case here -- so the function can take any value
            Select Case sSetting

                Case gsPROP_SHOWICONS

                    ' With Option Strict Off, Not on an Object is late bound. For a Boolean, True
                    ' becomes False. For an integer it is bitwise, so passing 1 gives Not 1 = -2,
                    ' and CBool stores HideIcons = True.
                    objFavorite.HideIcons = CBool(Not vValue)

                Case gsPROP_SHOWFAVINCONTVIEW
                    objContent.HideFavorites = CBool(Not vValue)

            End Select

        Catch excep As Exception

            ' The error is shown and then swallowed, so the caller cannot tell whether the setting
            ' was stored.
            GNShowErrorMessage(gERR_WRITE_REGISTRY, _
                                "KBFav_General::GNSaveRegistry", _
                                MsgBoxStyle.Information)


        End Try

    End Sub

    ''' <summary>
    ''' GCHandle.FromIntPtr throws when given zero or a value that is not a live handle. The Catch
    ''' then shows the error, and the function returns Nothing.
    ''' </summary>
    Public Function GetObjectFromPtr(ByVal lPtr As Integer) As Object


        Try
            ' lPtr is the IntPtr value of a GCHandle to the object (GCHandle.ToIntPtr).
            GetObjectFromPtr = System.Runtime.InteropServices.GCHandle.FromIntPtr(New IntPtr(lPtr)).Target

        Catch excep As Exception
            MsgBox(Err.Description, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GetObjectFromPtr")
        End Try

    End Function


    ''' <summary>
    ''' Copies the five Err fields into the module fields. Because there is only one slot, nested
    ''' save and restore pairs overwrite each other.
    ''' </summary>
    Public Sub GNSaveErrorObject()
        ''========================================================================="
        '' This sub save the error object that has been thrown asynchronoulsly.                                                        -
        ''========================================================================="
        Try
            'saves the error object
            'if the procedure has any re-entracy in the code thats being executed it would
            'throw another error.

            mlngErrNumer = Err.Number
            msErrDesc = Err.Description
            msErrSource = Err.Source

            msErrHelpFile = Err.HelpFile
            msErrHelpContext = Err.HelpContext
        Catch excep As Exception
            MsgBox(Err.Description, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNSaveErrorObject ")
        End Try
    End Sub

    ''' <summary>
    ''' If nothing was saved before, this writes back a zero number and empty strings, which clears
    ''' Err.
    ''' </summary>
    Public Sub GNRestoreErrorObject()
        ''========================================================================="
        '' This sub restores the error object that has been thrown asynchronoulsly.                                                
        ''========================================================================="
        Try
            'Restores the error object if it exists
            Err.Number = mlngErrNumer
            Err.Description = msErrDesc
            Err.Source = msErrSource

            Err.HelpFile = msErrHelpFile
            Err.HelpContext = msErrHelpContext
        Catch excep As Exception
            MsgBox(Err.Description, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNRestoreErrorObject")
        End Try
    End Sub
    ''' <summary>
    ''' The message is built as resource text, then the error number, then Err.Description. For
    ''' example, iResID 3020 with Err.Number 5 and description "X" gives "&lt;str3020 text&gt; 5:
    ''' X", titled "&lt;assembly name&gt; - sFunction". The function returns the MsgBox result, or
    ''' giNOTHING if it fails first.
    ''' </summary>
    Public Function GNShowErrorMessage(ByVal iResID As Integer, _
                                        ByVal sFunction As String, _
                                        ByVal lngButton As Integer) As Integer


        Dim sTitle As String

        Try
            'Get the saved error resource


            GNSaveErrorObject()

            GNShowErrorMessage = giNOTHING


            sTitle = (System.Reflection.Assembly.GetExecutingAssembly().GetName().Name) & _
                                " - " & sFunction

            ' An iResID of 0 skips the lookup, so the message holds only the error number and
            ' description.
            If iResID <> 0 Then

                'Get the resource string
                gsMsg = GNGetResString(iResID) & " "
            End If

            'Restore the object as the resource thrown other errors
            GNRestoreErrorObject()

            ' gsMsg is module-wide and would otherwise still hold the previous message when no
            ' lookup was done.
            If iResID = 0 Then

                gsMsg = vbNullString
            End If
            'Display the constructed error string
            If Err.Number <> 0 Then

                ' The "number: " prefix is added only when Err.Number is nonzero; with no error,
                ' only the description, possibly empty, follows the resource text.
                gsMsg = gsMsg & CStr(Err.Number) & ": "
            End If


            gsMsg = gsMsg & Err.Description

            ' lngButton is used as the MsgBoxStyle, and the result is the button the user pressed,
            ' converted to an Integer.
            GNShowErrorMessage = MsgBox(gsMsg, lngButton, sTitle)


        Catch excep As Exception
            MsgBox(excep.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNShowErrorMessage ")
        End Try

    End Function


    ''' <summary>
    ''' The key is "str" plus the ID, so 7525 reads "str7525". If objResource is Nothing or the call
    ''' fails, a message box is shown and Nothing is returned.
    ''' </summary>
    Public Function GNGetResString(ByVal iStringID As Integer) As String


        Try
            GNGetResString = objResource.getString("str" & iStringID.ToString)

        Catch excep As Exception


            MsgBox(excep.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNGetResString ")
        End Try


    End Function

    ''' <summary>
    ''' CRegistry is created on each call, and its GetKBServer result is returned as it is.
    ''' </summary>
    Public Function GNGetKBServer() As String

        Dim objKBC_Registry As CRegistry
        Try

            objKBC_Registry = New CRegistry

            GNGetKBServer = objKBC_Registry.GetKBServer()


        Catch excep As Exception

            MsgBox(excep.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNGetKBServer ")
            ' After the message box, the same error number is raised again, so the caller still
            ' receives the failure.
            Err.Raise(Err.Number, "KBFav_General::GNGetKBServer")

        End Try


    End Function


    ''' <summary>
    ''' Delegates to CTasks.ReplaceXMLCharToSpecChar.
    ''' </summary>
    Public Function GNCheckSpecialCharacters(ByVal sCurword As String) As String

        Dim objTasks As KB_GeneralTasks.CTasks

        Try
            objTasks = New KB_GeneralTasks.CTasks
            GNCheckSpecialCharacters = objTasks.ReplaceXMLCharToSpecChar(sCurword)
        Catch excep As Exception
            ' The input is assigned as the result, but Err.Raise on the next line throws, so the
            ' caller gets the error rather than this string.
            GNCheckSpecialCharacters = sCurword
            Err.Raise(Err.Number, "KBFav_General::GNCheckSpecialCharacters")

        End Try
    End Function
    Public Function GNReplaceSpecialCharacters(ByVal sFullName As String) As String
        Dim objTasks As KB_GeneralTasks.CTasks

        ' CTasks is created outside the Try, so a failure in its constructor reaches the caller
        ' without a message box.
        objTasks = New KB_GeneralTasks.CTasks()

        Try
            ' Delegates to CTasks.ReplaceSpecCharToXMLChar.
            GNReplaceSpecialCharacters = objTasks.ReplaceSpecCharToXMLChar(sFullName)
        Catch excep As Exception
            GNReplaceSpecialCharacters = sFullName
            MsgBox(excep.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNReplaceSpecialCharacters")
            Err.Raise(Err.Number, "KBFav_General::GNReplaceSpecialCharacters")

        End Try

    End Function


    ''' <summary>
    ''' Returns the 1-based position of the first entity found, checking them in a fixed order
    ''' rather than by position in the string. For "a&amp;lt;b&amp;amp;", &amp;amp; is checked first
    ''' and found at 7, so the result is 7, even though &amp;lt; starts at 2. The result is 0 when
    ''' no entity is found.
    ''' </summary>
    Public Function GNGetSpecialCharPos(ByVal sCurword As String) As Integer

        Dim iStartPos As Integer


        Try


            GNGetSpecialCharPos = 0

            iStartPos = InStr(sCurword, gsXML_AMP)

            If iStartPos <> 0 Then
                GNGetSpecialCharPos = iStartPos
                Exit Function
            End If

            iStartPos = InStr(sCurword, gsXML_LT)

            If iStartPos <> 0 Then
                GNGetSpecialCharPos = iStartPos
                Exit Function
            End If

            iStartPos = InStr(sCurword, gsXML_GT)

            If iStartPos <> 0 Then
                GNGetSpecialCharPos = iStartPos
                Exit Function
            End If

            iStartPos = InStr(sCurword, gsXML_QUOTE)
            If iStartPos <> 0 Then
                GNGetSpecialCharPos = iStartPos
                Exit Function
            End If

            iStartPos = InStr(sCurword, gsXML_APOS)
            If iStartPos <> 0 Then
                GNGetSpecialCharPos = iStartPos
                Exit Function
            End If

        Catch excep As Exception
            MsgBox(excep.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::GNGetSpecialCharPos")
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when neither check raises an error. Otherwise the raised text is shown
    ''' under the gERR_VALIDATE_DATA heading, and the function returns False.
    ''' </summary>
    Public Function IsValidDocName(ByVal sName As String) As Boolean

        Try
            'look for invalid characters in the document name
            If InStr(1, sName, gsINV_DOC_CHARS) <> 0 Then
                ' The resource text's "%s" is replaced with ".", so the message names the rejected
                ' character.
                Err.Description = GNGetResString(gERR_INV_CHARS)
                Err.Description = Replace(Err.Description, gsSTRING_PLACE_HOLDER, gsINV_DOC_CHARS)
                ' Adding vbObjectError keeps this module's numbers apart from Visual Basic's own
                ' run-time error numbers.
                Err.Number = vbObjectError + gERR_INV_CHARS
                ' Arguments left out of Err.Raise are taken from the Err properties already set,
                ' which is why the Description is assigned before raising.
                Err.Raise(Err.Number, , , , )
            End If


            Dim lngCount As Integer

            'look for any special xml characters
            lngCount = GNGetSpecialCharPos(sName)

            If lngCount <> 0 Then
                Err.Description = GNGetResString(gERR_SPC_CHARS)
                ' A fixed list of the five entities is appended so the user can see which
                ' sequences are refused.
                Err.Description = Err.Description & " [&amp;, &apos;, &gt;, &lt;, &quot;]"
                Err.Number = vbObjectError + gERR_SPC_CHARS
                Err.Raise(Err.Number, , , , )
            End If

            ' Reached only when both checks pass, so the False default is kept on any raised
            ' error.
            IsValidDocName = True

        Catch excep As Exception

            GNShowErrorMessage(gERR_VALIDATE_DATA, _
                             "KBFav_General::IsValidDocName", _
                             MsgBoxStyle.Exclamation)

        End Try
    End Function

    ''' <summary>
    ''' Delegates to CTasks.funReturnBookmark. On failure it shows the error number and description
    ''' and returns Nothing.
    ''' </summary>
    Public Function funReturnBookmark(ByRef rstrTemp As String) As System.Object

        Dim objTasks As KB_GeneralTasks.CTasks
        Dim sErrDesc As String

        Try

            objTasks = New KB_GeneralTasks.CTasks()

            funReturnBookmark = objTasks.funReturnBookmark(rstrTemp)

        Catch excep As Exception

            sErrDesc = "Error getting the bookmark from the HTML file " & CStr(Err.Number)
            sErrDesc = sErrDesc & ": " & Err.Description
            MsgBox(sErrDesc, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "KBFav_General::funReturnBookmark")
        End Try

    End Function

    ''' <summary>
    ''' ClientPath is joined directly to "RC\DotNet", so it must end with a backslash for the folder
    ''' path to be well formed.
    ''' </summary>
    Public Sub SetResource()


        Try

            Dim newbuilder As New CHKLMKBuilder()

            ' If this fails, objResource keeps its previous value, which is Nothing on the first
            ' call, so later GNGetResString calls fail and show message boxes.
            objResource = New Honeywell.International.Resources("KBFavoritesWCL", (newbuilder.ClientPath & gsRC_DOTNET_DIR))

        Catch excep As Exception

            MsgBox("KB_Favorites:KBFav_General - SetResource : " & excep.Message, MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub


End Module
