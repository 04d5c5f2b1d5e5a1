' Holds the shared state and constants for the master control: the resource object, keyword and
' form-load flags, font and colour preferences, executable and library file names, error codes and
' localized string IDs. SetResource must run before anything reads objResource, since the field
' stays Nothing until it succeeds. The ControlEvents interface is exposed to COM as IDispatch
' only, so script hosts reach navigatepage late-bound through its dispatch ID.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports Honeywell.International
Module Master_General
    ''' <summary>
    ''' Filled only by SetResource, and stays Nothing if that call has not run or has failed.
    ''' </summary>
    Public objResource As Honeywell.International.Resources

    Public mbIsKeyWordsLoaded As Boolean

    Public Const gstrCurrentNode As String = "CurrentNode"
    Public Const gstrPreviousNode As String = "PreviousNode"
    Public Const gstrNextNode As String = "NextNode"

    ''' <summary>
    ''' The trailing backslash lets a file name be appended directly, so "Bin\" &amp; gstrSTARTAPP
    ''' gives "Bin\StartApp.exe".
    ''' </summary>
    Public Const gstrBINFOLDER As String = "Bin\"
    Public Const gstrSTARTAPP As String = "StartApp.exe"
    Public Const gstrBRU As String = "KBBackupRestore.exe"
    Public Const gstrADMINUTILITY As String = "KB_AdminUtility.exe"
    Public Const gstrDEVELOPER As String = "KB_Developer.exe"
    Public Const gstrTREE As String = "KB_Tree.dll"
    Public Const gstrSEARCH As String = "KB_Search.dll"
    Public Const gstrMASTER As String = "KB_Master.dll"
    ''' <summary>
    ''' SetResource appends this to ClientPath with no separator, so ClientPath must already end in
    ''' a backslash for the combined path to be well formed.
    ''' </summary>
    Public Const gstrRC_DOTNET As String = "RC\DotNet"

    Public Const gSTR_BOLD As String = "Bold"
    Public Const gSTR_ITALIC As String = "Italic"
    Public Const gSTR_BOLD_ITALIC As String = "Bold Italic"
    Public Const gSTR_REGULAR As String = "Regular"
    Public Const gSTR_KNOWLEDGE_BUILDER As String = "Knowledge Builder:"
    Public Const gSTR_KBSAU As String = "KB Administration Utility:"
    Public Const gSTR_KBDEVELOPER As String = "KB Developer:"
    Public Const gSTR_BRU As String = "KB Backup Restore Utility :"

    Public gstr_Currentfont As System.Drawing.Font
    Public gstr_Defaultfont As System.Drawing.Font
    ''' <summary>
    ''' Font size bounds, 8 to 10 inclusive, kept as integers.
    ''' </summary>
    Public Const gstr_MaxfontSize As Integer = 10
    Public Const gstr_MinfontSize As Integer = 8

    Public Const gSTR_DEFAULTCOLOR As Integer = -2147483633
    Public gstr_Currentcolor As Integer

    Public Const gSTR_TAHOMAFONT As String = "Tahoma"     'defined as the default font

    Public gstrMsg As String
    Public Const gsSpace As String = " "

    'Forms intialization and unload variables
    Public gboolSearchInit As Boolean
    Public gboolFavInit As Boolean
    Public gboolTreeLoaded As Boolean

    ''' <summary>
    ''' Error numbers are offsets from this base, so gERR_ACCESS_SYSTEM_INFO is 3500 + 16 = 3516.
    ''' </summary>
    Public Const gERR_BASE As Integer = 3500
    Public Const gERR_ACCESS_SYSTEM_INFO As Integer = gERR_BASE + 16

    'Startup
    Public Const gSTR_NEWBASE As Integer = 8000

    ''' <summary>
    ''' String IDs are gSTR_NEWBASE plus an offset, so this one is 8000 + 1 = 8001. Offsets are not
    ''' contiguous, so a new ID must be checked against every existing constant to avoid a clash.
    ''' </summary>
    Public Const gSTR_CONTENTS_SEARCH As Integer = gSTR_NEWBASE + 1
    Public Const gSTR_FAVORITES As Integer = gSTR_NEWBASE + 3

    Public Const gSTR_ACCESSIBILITY As Integer = gSTR_NEWBASE + 4

    Public Const gSTR_KBT_INFO As Integer = gSTR_NEWBASE + 25

    Public Const gSTR_DETAILS As Integer = gSTR_NEWBASE + 34
    Public Const gSTR_ACCESS_PREF As Integer = gSTR_NEWBASE + 35

    Public Const gSTR_CHANGE As Integer = gSTR_NEWBASE + 44
    Public Const gSTR_RESTORE As Integer = gSTR_NEWBASE + 45
    Public Const gSTR_KBDE As Integer = gSTR_NEWBASE + 48
    Public Const gSTR_ABOUT_KBDE As Integer = gSTR_NEWBASE + 49
    Public Const gSTR_KBDE_INFO As Integer = gSTR_NEWBASE + 50

    Public Const gSTR_NOTICE As Integer = gSTR_NEWBASE + 51
    Public Const gSTR_VERSION As Integer = gSTR_NEWBASE + 52
    Public Const gSTR_OK As Integer = gSTR_NEWBASE + 53

    Public Const gSTR_SYSTEMINFO As Integer = gSTR_NEWBASE + 54

    Public Const gSTR_PROP_SAVED As Integer = gSTR_NEWBASE + 74

    Public Const gSTR_FONT As Integer = gSTR_NEWBASE + 80
    Public Const gSTR_FONT_STYLE As Integer = gSTR_NEWBASE + 81
    Public Const gSTR_FONT_SIZE As Integer = gSTR_NEWBASE + 82
    Public Const gSTR_BACKGROUND As Integer = gSTR_NEWBASE + 83
    Public Const gSTR_SHOW_ICONS As Integer = gSTR_NEWBASE + 84
    Public Const gSTR_SAVE_SETTINGS As Integer = gSTR_NEWBASE + 85
    ''' <summary>
    ''' Offset 86 is skipped here, so gSTR_BACK_COLOR_SETTINGS is 8087 while gSTR_BACKGROUND is
    ''' 8083.
    ''' </summary>
    Public Const gSTR_BACK_COLOR_SETTINGS As Integer = gSTR_NEWBASE + 87

    'View Preferences form strings
    Public Const gSTR_FONTSETTINGS As Integer = gSTR_NEWBASE + 88
    Public Const gSTR_SELECT_PREF_PAGE_CONF As Integer = gSTR_NEWBASE + 89
    Public Const gSTR_PROPERTIES As Integer = gSTR_NEWBASE + 90
    Public Const gSTR_CHANGECOLOR As Integer = gSTR_NEWBASE + 91

    Public Const gSTR_FILENAME As Integer = gSTR_NEWBASE + 92
    Public Const gSTR_FILESIZE As Integer = gSTR_NEWBASE + 93
    Public Const gSTR_FILEDATE As Integer = gSTR_NEWBASE + 94
    Public Const gSTR_FILEVERSION As Integer = gSTR_NEWBASE + 95

    Public Const gSTR_CONTENT_TAB As Integer = gSTR_NEWBASE + 96
    Public Const gSTR_SEARECH_TAB As Integer = gSTR_NEWBASE + 97
    Public Const gSTR_FAVOURITE_TAB As Integer = gSTR_NEWBASE + 98
    Public Const gSTR_PREFERENCE_TAB As Integer = gSTR_NEWBASE + 99

    ''' <summary>
    ''' gSTRDETAILS is 8000 + 100 = 8100, a different value from gSTR_DETAILS (8034) despite the
    ''' nearly identical name.
    ''' </summary>
    Public Const gSTRDETAILS As Integer = gSTR_NEWBASE + 100

    ' Master parent's value
    Public Const mintWebParentValue As Integer = -1
    ''' <summary>
    ''' Parent codes are -1 for a web parent (paired with gWEB_PARENT), 1 for a Windows parent and 0
    ''' for the default.
    ''' </summary>
    Public Const mintWinParentValue As Integer = 1
    Public Const mintDefaultParent As Integer = 0
    Public Const gWEB_PARENT As String = "IEXPLORE"


    '======================================================
    '  common structures ,variables and  Constants used in
    '     Client View Preferences form.
    '======================================================

    Public Const gINT_STANDARD_DPI As Integer = 96 'Standard DPI of any machine

    ''' <summary>
    ''' Reads ClientPath, joins it with gstrRC_DOTNET, and builds the resource object with the base
    ''' name "KB_MasterWCLNew". Any exception is caught and shown in a critical message box. On
    ''' failure objResource keeps its earlier value, which is Nothing on a first call.
    ''' </summary>
    Public Sub SetResource()
        Try
            Dim objWCL As New KB_Utilities.CHKLMKBuilder
            Dim strResourcePath As String = objWCL.ClientPath
            objResource = New Honeywell.International.Resources("KB_MasterWCLNew", strResourcePath & gstrRC_DOTNET)
        Catch ex As Exception
            MsgBox("MasterControl:SetResource - " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
End Module

''This interface is added for cross-domain communication.
''Java script method is calling "Navigate page" method in KB_Master on 
''"UserControl_Resize" event of Master_Control.ctl
<System.Runtime.InteropServices.GuidAttribute("701A2C90-E1B4-4272-873C-3282D0577ECE"), _
System.Runtime.InteropServices.InterfaceTypeAttribute( _
System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface ControlEvents

    ''' <summary>
    ''' Script callers bind to navigatepage through dispatch ID 1 and the interface GUID above.
    ''' Changing either one, or the parameter order, breaks those late-bound calls.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1)> _
    Sub navigatepage(ByVal spath As String, ByVal sbookmark As String)

End Interface
