' Reads and writes a string value named Path under a subkey of a fixed HKEY_LOCAL_MACHINE branch,
' using the ANSI advapi32 registry calls. mstrGetDesPath opens the subkey for query, asks for the
' value's size, then reads the value into a buffer of that size. msetPathInfo creates or opens the
' subkey for writing and stores the value. Both methods use the caller's key name as the last path
' segment, so a value written under one name is read back under that same name. Failures return an
' empty string or end silently, and no error reaches the caller.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Friend Class clsRegAccess

    '--------------------------------------------------------------------------------
    ' clsRegAccess.cls
    '
    ' This class contains methods for reading the machine registries and writing to 
    ' HKEY_LOCAL_MACHINE of registries.
    '
    '--------------------------------------------------------------------------------
    Private Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As TSECURITY_ATTRIBUTE, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Private Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef lHKeyHandle As Integer) As Integer
    Private Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' This uses the same entry point as RegQueryValueExString, but lpData is an Integer so 0 can
    ''' be passed; with no buffer, the call reports only the value's type and its size in bytes
    ''' through lpcbData.
    ''' </summary>
    Private Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer

    ''' <summary>
    ''' This layout is passed as lpSecurityAttributes to RegCreateKeyEx, and its length field must
    ''' hold the structure's own size.
    ''' </summary>
    Private Structure TSECURITY_ATTRIBUTE
        Dim lLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' These are standard Win32 access masks, the success code and the predefined
    ''' HKEY_LOCAL_MACHINE handle; only the write, read-rights, query and success values are used
    ''' below.
    ''' </summary>
    Private Const mcReg_SZ As Long = 1
    Private Const mcKEY_WRITE As Long = &H20006
    Private Const mcERROR_SUCCESS As Long = 0&
    Private Const mcHKEY_LOCAL_MACHINE As Long = &H80000002
    Private Const mcREAD_CONTROL As Long = &H20000
    Private Const mcSYNCHRONIZE As Long = &H100000
    Private Const mcSTANDARD_RIGHTS_READ As Integer = &H20000
    Private Const mcKEY_QUERY_VALUE As Long = &H1
    Private Const mcKEY_ENUMERATE_SUB_KEYS As Long = &H8
    Private Const mcKEY_NOTIFY As Long = &H10
    Private Const mcKEY_READ As Boolean = True

    Public Function mstrGetDesPath(ByVal vstrKey As String) As String
        'Retrieve the dest path for SearchWords*.doc
        'Returns: string - mstrGetDesPath  The dest path
        'Arguments : vstrKey - The key to search for values from the registry

        On Error GoTo L0
        Dim alngKeyType As Integer, alnghKey As Integer, alngLength As Integer, lResult As Integer
        Dim sBuffer As String, strDestPath As String, lngKey As Integer, strKey As String

        lngKey = mcHKEY_LOCAL_MACHINE
        strKey = "Software\Honeywell\PST\Knowledge Builder\Compiler\KBSearchWord\" & vstrKey
        lResult = RegOpenKeyEx(lngKey, strKey, 0, mcSTANDARD_RIGHTS_READ Or mcKEY_QUERY_VALUE, alnghKey)
        strKey = "Path"
        ' The first query passes no buffer, so only the size in bytes comes back in alngLength,
        ' counting any terminating null; a stored "abc" with its null gives 4.
        lResult = RegQueryValueExNULL(alnghKey, strKey, 0, alngKeyType, 0, alngLength)
        ' The buffer is exactly that size, and the second call fills it. If the open or the size
        ' query failed, the second call fails too and the result is an empty string.
        sBuffer = New String(vbNullChar, alngLength)
        strKey = "Path"
        lResult = RegQueryValueExString(alnghKey, strKey, 0, alngKeyType, sBuffer, alngLength)
        If lResult = mcERROR_SUCCESS Then
            ' Keeps the text before the first null; a value stored without its null is kept
            ' whole.
            strDestPath = Left$(sBuffer, InStr(1, sBuffer & vbNullChar, vbNullChar) - 1)
        Else
            strDestPath = vbNullString
        End If
        ' The handle is closed whether or not the read succeeded.
        lResult = RegCloseKey(alnghKey)

        mstrGetDesPath = strDestPath
        Exit Function
' Any runtime error ends here with an empty string, so a caller cannot tell a missing key from a
' failed read.
L0:
        mstrGetDesPath = vbNullString
    End Function

    Public Sub msetPathInfo(ByVal vstrKey As String, ByVal vstrKeyValue As String)
        'NOTE: Does not check for existing registry key
        On Error GoTo L0

        Dim uSecAttr As TSECURITY_ATTRIBUTE
        Dim alnghKey As Integer, lResult As Integer, lngDisposition As Integer
        Dim strKeyType As String, lngKey As Integer, strKey As String, strKeyValue As String

        ' lLength holds the structure size, a zero descriptor gives the key default security, and
        ' bInheritHandle lets child processes inherit the returned handle.
        uSecAttr.lLength = Len(uSecAttr)
        uSecAttr.lpSecurityDescriptor = 0
        uSecAttr.bInheritHandle = True

        lngKey = mcHKEY_LOCAL_MACHINE
        strKey = "Software\Honeywell\PST\Knowledge Builder\Compiler\KBSearchWord\" & vstrKey
        ' This opens the subkey if it exists, or creates it along with any missing parent levels.
        lResult = RegCreateKeyEx(lngKey, strKey, 0, "", 0, mcKEY_WRITE, uSecAttr, alnghKey, lngDisposition)
        ' If the create fails, for example without write rights to HKEY_LOCAL_MACHINE, the call
        ' ends with nothing written and no signal to the caller.
        If lResult <> mcERROR_SUCCESS Then
            Exit Sub
        End If

        strKeyValue = vstrKeyValue
        strKey = "Path"
        ' cbData counts the terminating null, which a REG_SZ value holds.
        lResult = RegSetValueEx(alnghKey, strKey, 0, mcReg_SZ, strKeyValue, Len(strKeyValue) + 1)
        lResult = RegCloseKey(alnghKey)
        Exit Sub
' Runtime errors end the call silently.
L0:
    End Sub
End Class
