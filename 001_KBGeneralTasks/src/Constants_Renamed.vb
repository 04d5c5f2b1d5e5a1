Option Strict Off
Option Explicit On

Module Constants_Renamed

    '**********************************************************************
    'FUNCTION: 	    Constants.vb
    'DESCRIPTION:	    Defines program-wide constants
    'FUNCTIONS:	    (None)
    '**********************************************************************

    'GRFC error codes.  Errors in this DLL are in the range 1600-1949.
    ' The upper range is reserved as follows: 1650-1699 (gGT error codes)
    Public Const gERRNUM_FILE_NOT_FOUND As Short = 1650
    Public Const gERRNUM_DUPLICATE_KB As Short = 1660
    Public Const gERRNUM_SET_KB_SELECTION As Short = 1953

    'Set UniqueID = 1 since these constants are for the GT class only
    '   Constants for the code list file
    Public Const gGT_DOCS_DIR As String = "Docs"

    'Constants for gGTKB_Selection class file
    Public Const gGTKB_SELECTION_FILE As String = "KB_Selection.xml"

    '   Constants for DrillController-related tasks
    Public Const gDRC_KBTOOLS As String = "Knowledge Builder Tools"

    '   Constants for the rare words
    'HTM Special Characters
    Public Const gGN_HTMSPECIALCHAR_START As String = "&#"
    Public Const gGN_HTMSPECIALCHAR_END As String = ";"

    'ASCII values
    Public Const gGN_ASC_INT_START As Short = 47
    Public Const gGN_ASC_INT_END As Short = 58
    Public Const gGN_ASCVALIDCHAR_START As Short = 29
    Public Const gGN_ASCVALIDCHAR_END As Short = 127

    'Error message
    Public gstrMsg As String

    'Parent values
    Public Const miWebParentValue As Integer = -1
    Public Const miWinParentValue As Integer = 1

    ''' <summary>
    ''' Builds the selection file path as server root, then the Docs folder, then the file name,
    ''' e.g. "\\srv\kb" gives "\\srv\kb\Docs\KB_Selection.xml".
    ''' </summary>
    Public Function GetKBSelectionFilePath() As String
        On Error GoTo ErrorHandler
        Dim pobjCRegistry As KB_Utilities.CRegistry
        Dim pstrKBServer As String

        GetKBSelectionFilePath = Nothing

        '   Get the KB_Server from the computer registry
        pobjCRegistry = New KB_Utilities.CRegistry
        pstrKBServer = pobjCRegistry.GetHKLMKBServer()

        ' Len is 0 for an empty or missing server value, so no separator is added and the result
        ' becomes the relative path "Docs\KB_Selection.xml".
        If Len(pstrKBServer) Then pstrKBServer = AppendBackSlash(pstrKBServer)

        GetKBSelectionFilePath = pstrKBServer & gGT_DOCS_DIR & "\" & gGTKB_SELECTION_FILE

        Exit Function
ErrorHandler:
        ' Re-raises with the original number and description, so callers get the registry error
        ' rather than a returned path.
        Err.Raise(Err.Number, "CKBContentRepositories::GetKBSelectionFilePath()", Err.Description)
    End Function

    Public Function AppendBackSlash(ByVal sPath As String) As String
        On Error GoTo ErrorHandler
        Dim sTemp As String

        'Add a backslash unless the path already ends in one
        If Right$(sPath, 1) = "\" Or Right$(sPath, 1) = "/" Then
            sTemp = vbNullString
        Else
            sTemp = "\"
        End If

        AppendBackSlash = sPath & sTemp

        Exit Function

ErrorHandler:
        gstrMsg = CStr(Err.Number)
        gstrMsg = gstrMsg & ": " & Err.Description
        MsgBox(gstrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "KB_GeneralTasks - Constants::AppendBackSlash()")

        ' On failure the path comes back unchanged after the message box, so callers keep running.
        AppendBackSlash = sPath

    End Function

End Module
