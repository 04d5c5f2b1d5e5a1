Option Strict Off
Option Explicit On
Imports Microsoft.Win32
''' <summary>
''' Remembers the last destination folder of the file copy: the Path value of one subkey below
''' the same HKEY_LOCAL_MACHINE branch that KB_WordRetriever's clsRegAccess uses.
''' </summary>
Friend Class clsRegAccess

    Private Const mcKEY As String = "Software\Honeywell\PST\Knowledge Builder\Compiler\KBFileCopy"

    Public Function mstrGetDesPath() As String
        'Retrieve the last destination folder
        'Returns: string - mstrGetDesPath  The dest path, vbNullString when none is saved
        On Error GoTo L0
        Dim objKey As RegistryKey
        mstrGetDesPath = vbNullString
        objKey = Registry.LocalMachine.OpenSubKey(mcKEY)
        If Not objKey Is Nothing Then
            mstrGetDesPath = CStr(objKey.GetValue("Path"))
            objKey.Close()
        End If
        Exit Function
L0:
        mstrGetDesPath = vbNullString
    End Function

    Public Sub msetPathInfo(ByVal vstrKeyValue As String)
        'NOTE: Does not check for existing registry key
        On Error GoTo L0
        Dim objKey As RegistryKey
        ' CreateSubKey also opens an existing key, so an earlier Path value is overwritten.
        objKey = Registry.LocalMachine.CreateSubKey(mcKEY)
        objKey.SetValue("Path", vstrKeyValue)
        objKey.Close()
        Exit Sub
L0:
    End Sub
End Class
