' The client install folder as the installer records it under HKEY_LOCAL_MACHINE.
Public Class CHKLMKBuilder

    Friend Const KB_KEY As String = "SOFTWARE\Honeywell\PST\Knowledge Builder"

    ' HKLM Client value with a trailing separator (callers append "Bin\..." or "RC\DotNet");
    ' "" when the key or the value is missing.
    Public ReadOnly Property ClientPath() As String
        Get
            Dim strClient As String
            Try
                strClient = Trim(CRegistry.ReadValue(Registry.LocalMachine, "Client"))
                If strClient <> "" AndAlso Not (strClient.EndsWith("\") OrElse strClient.EndsWith("/")) Then
                    strClient = strClient & "\"
                End If
                ClientPath = strClient
            Catch ex As Exception
                ClientPath = ""
            End Try
        End Get
    End Property

End Class
