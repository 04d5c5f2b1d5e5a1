' Facts about this user's machine: the My Documents folder and the versions of the installed tools.
Public Class CSystemInfo

    ' The user's My Documents folder with no trailing separator: the Shell Folders "Personal"
    ' value (as 003 reads it), else the system's own My Documents folder.
    Public ReadOnly Property MyDocsLocation() As String
        Get
            Dim objKey As RegistryKey
            Dim strDocs As String = ""
            Try
                objKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
                If Not objKey Is Nothing Then
                    strDocs = Trim(CStr(objKey.GetValue("Personal", "")))
                    objKey.Close()
                End If
            Catch ex As Exception
                strDocs = ""
            End Try
            If strDocs = "" Then strDocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' A bare root ("C:\" or "/") keeps its separator.
            If Len(strDocs) > 1 AndAlso Not strDocs.EndsWith(":\") Then strDocs = strDocs.TrimEnd("\"c, "/"c)
            MyDocsLocation = strDocs
        End Get
    End Property

    ' The file version of vstrPath; "" when the file is missing or has none.
    Public Function FileVersion(ByVal vstrPath As String) As String
        FileVersion = ""
        Try
            If Len(vstrPath) = 0 OrElse Not File.Exists(vstrPath) Then Exit Function
            ' The version reader opens the path itself: give it this system's separator.
            FileVersion = Diagnostics.FileVersionInfo.GetVersionInfo(vstrPath.Replace("\"c, Path.DirectorySeparatorChar)).FileVersion
            If FileVersion Is Nothing Then FileVersion = ""
        Catch ex As Exception
            FileVersion = ""
        End Try
    End Function

    ' Versions of the tools installed beside the client (the names 006 Master_General.vb lists).
    Public ReadOnly Property KBSystemAdminVersion() As String
        Get
            KBSystemAdminVersion = FileVersion(New CHKLMKBuilder().ClientPath & "Bin\KB_AdminUtility.exe")
        End Get
    End Property

    Public ReadOnly Property KBDeveloperVersion() As String
        Get
            KBDeveloperVersion = FileVersion(New CHKLMKBuilder().ClientPath & "Bin\KB_Developer.exe")
        End Get
    End Property

    Public ReadOnly Property KBBRUVersion() As String
        Get
            KBBRUVersion = FileVersion(New CHKLMKBuilder().ClientPath & "Bin\KBBackupRestore.exe")
        End Get
    End Property

End Class
