' Holds the state the word retriever shares across its parts: the book folder, the XML writer and
' the SAX content handler that generated entries are written to, and the per-level link array
' filled while headings are parsed. It also defines resource string ids, registry paths and file
' names. Its helpers probe the machine: whether a COM object can be created from its ProgID,
' whether a registry key exists, and where the server is located according to current-user or
' machine-wide settings.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Interop.MSXML2
Imports stdole
Imports Microsoft.Win32
Module global_variables
    Public gbSearchStop As Boolean
    Public gobjTextStream As Interop.Scripting.TextStream
    Public gstrBookFolder As String
    Public gstrBookFile As String
    Public gstrKBTitlesPath As String
    Public gstrProjectName As String
    ''' <summary>
    ''' When the content handler joins link slots, any entry equal to this value is left out, except
    ''' slot 1.
    ''' </summary>
    Public gFPath As String
    Public gobjXMLWriter As MXXMLWriter40
    ''' <summary>
    ''' This handler receives the FT entries the content handler generates, so it must be set before
    ''' a book is parsed.
    ''' </summary>
    Public gobjContentHandler As IVBSAXContentHandler
    Public gintSectStart As Short
    ''' <summary>
    ''' The array is indexed by heading level plus one; the content handler grows it with ReDim
    ''' Preserve and joins slots 1 up to the current level into one link path.
    ''' </summary>
    Public gArrFullLink() As String
    Public gNoKBTOCContent As Boolean
    Public gbDynHelp As Boolean
    Public gstrBookName As String
    Public gstrLangID As String
    Public gstrKBServer As String

    Public Const gstrDOCS As String = "Docs"
    Public Const gstrENU As String = "ENU"

    Private Const gHKEY_LOCAL_MACHINE As Long = &H80000002
    Private Const gSTANDARD_RIGHTS_READ As Long = &H20000
    Private Const gSYNCHRONIZE As Long = &H100000
    Private Const gKEY_QUERY_VALUE As Long = &H1
    Private Const gKEY_ENUMERATE_SUB_KEYS As Long = &H8
    Private Const gKEY_NOTIFY As Long = &H10

    Public Const gERROR_NONE As Long = 0

    Public Const gIDS_FILE As Integer = 122
    Public Const gIDS_FILENOTFOUND As Integer = 130
    Public Const gIDS_SEARCHWORD_GENERATION_FOR_PDF_TAKES_TIME As Integer = 133
    'Acrobat Writer is not Installed
    Public Const gIDS_ACROBAT_WRITER_NOT_INSTALLED As Integer = 101
    'WORD is not Installed
    Public Const gIDS_WORD_NOT_INSTALLED As Integer = 134
    ''' <summary>
    ''' These module-level ANSI registry calls are used by checkWhetherKeyExist.
    ''' </summary>
    Public Declare Function WinRegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Public Declare Function WinRegCloseKey Lib "advapi32.dll" Alias "RegCloseKey" (ByVal hKey As Integer) As Integer
    Public Const gKEY_READ As Boolean = True

    Public Const gsADOBE_READER_PATH As String = "SOFTWARE\Adobe\Acrobat Reader"
    Public Const gsERRMSG As Integer = 102

    Public Const KB_SERVER_LOCATION As String = "SOFTWARE\Honeywell\PST\Knowledge Builder"
    Public Const KB_DELIMITER_FILE As String = "KB_Delimiter.xml"
    Public Const KB_SEARCHWORD_TEMP_FILE As String = "SearchWords_Temp.doc"

    ''' <summary>
    ''' Returns True only when the COM object can be created. CreateObject throws when the ProgID is
    ''' not registered, and the Catch path then leaves the result False.
    ''' </summary>
    Public Function CheckAdobeWriterInstalled() As Boolean
        Dim objPDDoc As Object
        Try
            CheckAdobeWriterInstalled = False
            objPDDoc = CreateObject("AcroExch.PDDoc")
            If Err.Number = 0 Then
                CheckAdobeWriterInstalled = True
            Else
                CheckAdobeWriterInstalled = False
                Exit Function
            End If
            Exit Function

        Catch ex As Exception
            objPDDoc = Nothing
            Exit Function
        End Try

    End Function
    Public Function CheckAdobeReaderInstalled() As Boolean
        Try
            CheckAdobeReaderInstalled = False
            ' The existence of the key alone counts as installed; no value under it is read.
            CheckAdobeReaderInstalled = checkWhetherKeyExist(gHKEY_LOCAL_MACHINE, gsADOBE_READER_PATH)
            Exit Function
        Catch ex As Exception
            CheckAdobeReaderInstalled = False
        End Try
    End Function

    ''' <summary>
    ''' vlngKey is a predefined root handle such as gHKEY_LOCAL_MACHINE. On an exception, a message
    ''' box is shown and the result stays at its default of False.
    ''' </summary>
    Public Function checkWhetherKeyExist(ByVal vlngKey As Integer, ByVal vsKeyPath As String) As Boolean
        Dim lngResult, LngSubKeyHandle As Integer
        Try
            ' Only whether the open succeeds matters; no value is read, and the key is closed.
            lngResult = WinRegOpenKeyEx(vlngKey, vsKeyPath, 0, gSTANDARD_RIGHTS_READ Or gKEY_QUERY_VALUE Or gSYNCHRONIZE, LngSubKeyHandle)
            If (lngResult = gERROR_NONE) Then
                checkWhetherKeyExist = True
                WinRegCloseKey(LngSubKeyHandle)
            Else
                checkWhetherKeyExist = False
            End If

            Exit Function
        Catch ex As Exception
            ' The function name is the message text, and the exception text becomes the title.
            MsgBox("KB_WordRetriever::checkWhetherKeyExist()", , ex.Message)
        End Try
    End Function

    Public Function GetServrLocation() As String
        Dim objReg As RegistryKey
        Dim strUSP As String
        Dim strServer, strUNC As String
        Try
            ' The current-user settings decide where to read. When their User Server value is the
            ' string "True", UNC and Server come from the same key; otherwise they come from the
            ' machine-wide key with the same path. A missing key raises an exception, shows a
            ' message box and returns Nothing.
            objReg = Registry.CurrentUser.OpenSubKey("Software\Honeywell\PST\Knowledge Builder")
            strUSP = objReg.GetValue("User Server")
            If (strUSP = "True") Then
                strUNC = objReg.GetValue("UNC")
                strServer = objReg.GetValue("Server")
            Else
                objReg.Close()
                objReg = Nothing
                objReg = Registry.LocalMachine.OpenSubKey("Software\Honeywell\PST\Knowledge Builder")
                strUNC = objReg.GetValue("UNC")
                strServer = objReg.GetValue("Server")
            End If
            objReg.Close()
            ' Both parts are trimmed, and a non-blank UNC goes in front of the server: UNC " A "
            ' and Server "B " give "AB", while an empty UNC returns the server alone.
            strServer = Trim(strServer)
            If Not Trim(strUNC) = vbNullString Then
                strServer = (Trim(strUNC) + strServer)
            End If
            GetServrLocation = strServer
            Exit Function
        Catch ex As Exception
            MsgBox("KB_WordRetriever::GetServrLocation()", , ex.Message)
        End Try
    End Function
End Module
