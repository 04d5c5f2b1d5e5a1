' The user's font and colour preferences, kept in the preferences file (see CLoadConfig).
Public Class COptions

    Private Const SECTION As String = "Options"
    Private Const DEFAULT_FONT As String = "Tahoma"
    Private Const DEFAULT_SIZE As Integer = 8
    ' The system colour "button face" as an OLE colour.
    Private Const DEFAULT_COLOR As Integer = &H8000000F

    Public Property FontType() As String
        Get
            FontType = CLoadConfig.GetValue(SECTION, "FontType", DEFAULT_FONT)
            If Trim(FontType) = "" Then FontType = DEFAULT_FONT
        End Get
        Set(ByVal Value As String)
            CLoadConfig.SetValue(SECTION, "FontType", Value)
        End Set
    End Property

    ' Never 0: a missing, unreadable or non-positive size gives the default.
    Public Property FontSize() As Integer
        Get
            FontSize = CLoadConfig.GetInteger(SECTION, "FontSize", DEFAULT_SIZE)
            If FontSize <= 0 Then FontSize = DEFAULT_SIZE
        End Get
        Set(ByVal Value As Integer)
            CLoadConfig.SetValue(SECTION, "FontSize", CStr(Value))
        End Set
    End Property

    ' 0 Regular, 1 Bold, 2 Italic, 3 Bold and Italic.
    Public Property FontStyle() As Integer
        Get
            FontStyle = CLoadConfig.GetInteger(SECTION, "FontStyle", 0)
        End Get
        Set(ByVal Value As Integer)
            CLoadConfig.SetValue(SECTION, "FontStyle", CStr(Value))
        End Set
    End Property

    ' An OLE colour.
    Public Property BackgroundColor() As Integer
        Get
            BackgroundColor = CLoadConfig.GetInteger(SECTION, "BackgroundColor", DEFAULT_COLOR)
        End Get
        Set(ByVal Value As Integer)
            CLoadConfig.SetValue(SECTION, "BackgroundColor", CStr(Value))
        End Set
    End Property

End Class
