' The user's Contents preferences, kept in the preferences file (see CLoadConfig).
Public Class CContent

    Private Const SECTION As String = "Content"

    ' Stored as given. The callers use True as "show the contents icons" (006 KB_Master,
    ' 007 KB_TreeView), so the default, True, shows them.
    Public Property HideIcons() As Boolean
        Get
            HideIcons = CLoadConfig.GetBoolean(SECTION, "HideIcons", True)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "HideIcons", CStr(Value))
        End Set
    End Property

    ' Stored as given; default False.
    Public Property HideFavorites() As Boolean
        Get
            HideFavorites = CLoadConfig.GetBoolean(SECTION, "HideFavorites", False)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "HideFavorites", CStr(Value))
        End Set
    End Property

    ' Names of the booksets hidden from Contents, 1-based. Nothing hidden gives an empty
    ' Collection (never Nothing: 007 ReloadFavorites reloads the favourites only for a Collection).
    Public Property HideKB() As Collection
        Get
            HideKB = CLoadConfig.GetList(SECTION, "HideKB")
        End Get
        Set(ByVal Value As Collection)
            CLoadConfig.SetList(SECTION, "HideKB", Value)
        End Set
    End Property

    ' Topics hidden from Contents, 1-based; an empty Collection when none.
    Public Property HideTopics() As Collection
        Get
            HideTopics = CLoadConfig.GetList(SECTION, "HideTopics")
        End Get
        Set(ByVal Value As Collection)
            CLoadConfig.SetList(SECTION, "HideTopics", Value)
        End Set
    End Property

    ' An AddDate text of KB_Selection.xml as "yyyy-MM-dd HH:mm:ss", which CDate reads in any
    ' culture. Compact ("20050201", "20050201143000") and US ("02/01/2005") forms are read
    ' first, then whatever this culture reads; text that is no date is given back unchanged.
    Public Function strFormatDate(ByVal vstrDate As String) As String
        Dim dtDate As Date
        Dim astrFormats() As String = {"yyyyMMdd", "yyyyMMddHHmmss", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss", "MM/dd/yyyy", "M/d/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy h:mm:ss tt"}
        strFormatDate = vstrDate
        Try
            If Date.TryParseExact(Trim(vstrDate), astrFormats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate) _
               OrElse Date.TryParse(Trim(vstrDate), dtDate) Then
                strFormatDate = dtDate.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
            strFormatDate = vstrDate
        End Try
    End Function

End Class
