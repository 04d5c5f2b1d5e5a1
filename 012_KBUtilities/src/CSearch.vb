' The user's Search preferences, kept in the preferences file (see CLoadConfig): what the
' search preferences page (013 KB_SearchProperties) stores and the Search tab (KB_SearchOCX) reads.
Public Class CSearch

    Private Const SECTION As String = "Search"

    ' Names of the booksets ("My Favorites" among them) left out of the search, 1-based; an
    ' empty Collection when none.
    Public Property HideKB() As Collection
        Get
            HideKB = CLoadConfig.GetList(SECTION, "HideKB")
        End Get
        Set(ByVal Value As Collection)
            CLoadConfig.SetList(SECTION, "HideKB", Value)
        End Set
    End Property

    ' Default False.
    Public Property MatchCase() As Boolean
        Get
            MatchCase = CLoadConfig.GetBoolean(SECTION, "MatchCase", False)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "MatchCase", CStr(Value))
        End Set
    End Property

    ' Default False.
    Public Property ExactPhrase() As Boolean
        Get
            ExactPhrase = CLoadConfig.GetBoolean(SECTION, "ExactPhrase", False)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "ExactPhrase", CStr(Value))
        End Set
    End Property

    ' KB_SearchOCX.enumMultiWordSearchOption as a number; default 0.
    Public Property MultiWordSearch() As Integer
        Get
            MultiWordSearch = CLoadConfig.GetInteger(SECTION, "MultiWordSearch", 0)
        End Get
        Set(ByVal Value As Integer)
            CLoadConfig.SetValue(SECTION, "MultiWordSearch", CStr(Value))
        End Set
    End Property

    ' Default True.
    Public Property ShowResultGrid() As Boolean
        Get
            ShowResultGrid = CLoadConfig.GetBoolean(SECTION, "ShowResultGrid", True)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "ShowResultGrid", CStr(Value))
        End Set
    End Property

    ' Default False.
    Public Property ShowHitResultByRelease() As Boolean
        Get
            ShowHitResultByRelease = CLoadConfig.GetBoolean(SECTION, "ShowHitResultByRelease", False)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "ShowHitResultByRelease", CStr(Value))
        End Set
    End Property

    ' Default True.
    Public Property ShowKeywordIndexGrid() As Boolean
        Get
            ShowKeywordIndexGrid = CLoadConfig.GetBoolean(SECTION, "ShowKeywordIndexGrid", True)
        End Get
        Set(ByVal Value As Boolean)
            CLoadConfig.SetValue(SECTION, "ShowKeywordIndexGrid", CStr(Value))
        End Set
    End Property

    ' An OLE colour; default 255 (red).
    Public Property HitHighlightColor() As Integer
        Get
            HitHighlightColor = CLoadConfig.GetInteger(SECTION, "HitHighlightColor", &HFF)
        End Get
        Set(ByVal Value As Integer)
            CLoadConfig.SetValue(SECTION, "HitHighlightColor", CStr(Value))
        End Set
    End Property

End Class
