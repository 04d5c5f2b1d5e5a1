' The user's favourites folder and its preference (see CLoadConfig).
Public Class CFavorites

    Private Const SECTION As String = "Favorites"

    ' <My Documents>\KB_Favorites\ (trailing separator) once the folder and its KB_TOC.xml
    ' exist; "" before, so a caller first makes them (002 CKB_Fav.InitialLoad: AddNewUser).
    Public ReadOnly Property Location() As String
        Get
            Dim strFolder As String
            Location = ""
            Try
                strFolder = New CSystemInfo().MyDocsLocation & "\KB_Favorites\"
                If Directory.Exists(strFolder) AndAlso File.Exists(strFolder & "KB_TOC.xml") Then
                    Location = strFolder
                End If
            Catch ex As Exception
                Location = ""
            End Try
        End Get
    End Property

    ' True hides the favourites icons; default False.
    Public Property HideIcons() As Boolean
        Get
            HideIcons = CLoadConfig.GetBoolean(SECTION, "HideIcons", False)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "HideIcons", CStr(Value))
        End Set
    End Property

End Class
