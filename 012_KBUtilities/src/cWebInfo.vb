' Who hosts the client, and file checks that never raise.
Public Class cWebInfo

    ' The host: -1 a web browser, 1 a Windows program, 0 not said (006 Master_General.vb).
    Public Shared miParent As Integer

    Public Sub SetKBParent(ByVal vintParent As Integer)
        miParent = vintParent
    End Sub

    ' True when the file exists; a trailing "#bookmark" is left out. False for an empty path
    ' or any error.
    Public Function CheckFileExists(ByVal vstrPath As String) As Boolean
        CheckFileExists = False
        Try
            If Len(vstrPath) = 0 Then Exit Function
            If File.Exists(vstrPath) Then
                CheckFileExists = True
            ElseIf InStrRev(vstrPath, "#") > 1 Then
                CheckFileExists = File.Exists(Left(vstrPath, InStrRev(vstrPath, "#") - 1))
            End If
        Catch ex As Exception
            CheckFileExists = False
        End Try
    End Function

    ' True when the folder exists. False for an empty path or any error.
    Public Function CheckFolderExists(ByVal vstrPath As String) As Boolean
        CheckFolderExists = False
        Try
            If Len(vstrPath) = 0 Then Exit Function
            CheckFolderExists = Directory.Exists(vstrPath)
        Catch ex As Exception
            CheckFolderExists = False
        End Try
    End Function

End Class
