' The registry values of the install: the KB server root (it holds Docs\) and the screen's DPI.
Public Class CRegistry

    ' A value of the Knowledge Builder key under vobjHive as a string; "" when missing.
    Friend Shared Function ReadValue(ByVal vobjHive As RegistryKey, ByVal vstrName As String) As String
        Dim objKey As RegistryKey
        ReadValue = ""
        Try
            objKey = vobjHive.OpenSubKey(CHKLMKBuilder.KB_KEY)
            If objKey Is Nothing Then Exit Function
            Try
                ReadValue = CStr(objKey.GetValue(vstrName, ""))
            Finally
                objKey.Close()
            End Try
        Catch ex As Exception
            ReadValue = ""
        End Try
    End Function

    ' UNC and Server of vobjHive, trimmed and joined with no separator added (the rule of
    ' 003 GetServrLocation: UNC "\\host\" and Server "kb" give "\\host\kb").
    Private Function ServerOf(ByVal vobjHive As RegistryKey) As String
        Dim strUNC As String
        Dim strServer As String
        strUNC = Trim(ReadValue(vobjHive, "UNC"))
        strServer = Trim(ReadValue(vobjHive, "Server"))
        ServerOf = strUNC & strServer
    End Function

    ' The KB server root: the per-user UNC and Server when HKCU "User Server" is "True",
    ' else the machine's; "" when none is set.
    Public Function GetKBServer() As String
        If ReadValue(Registry.CurrentUser, "User Server") = "True" Then
            GetKBServer = ServerOf(Registry.CurrentUser)
        Else
            GetKBServer = ServerOf(Registry.LocalMachine)
        End If
    End Function

    ' The machine's KB server root only (HKLM UNC and Server).
    Public Function GetHKLMKBServer() As String
        GetHKLMKBServer = ServerOf(Registry.LocalMachine)
    End Function

    ' The screen's horizontal DPI; 96 when it cannot be read (callers divide by it).
    Public Function GetCurrentDPIValue() As Integer
        Dim objGraphics As System.Drawing.Graphics
        GetCurrentDPIValue = 96
        Try
            objGraphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            Try
                If CInt(objGraphics.DpiX) > 0 Then GetCurrentDPIValue = CInt(objGraphics.DpiX)
            Finally
                objGraphics.Dispose()
            End Try
        Catch ex As Exception
            GetCurrentDPIValue = 96
        End Try
    End Function

End Class
