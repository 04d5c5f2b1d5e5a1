Option Strict Off
Option Explicit On

''' <summary>
''' The Search tab: the keyword index of the searched booksets, a search box and the topics a
''' search finds (title, bookset, hits). Choosing a topic raises navigatepage with the
''' document's full path; a topic of a bookset can be added to the favourites.
''' </summary>
Public Class KB_SearchOCX
    Inherits System.Windows.Forms.UserControl

    Public Enum enumMultiWordSearchOption
        ' A topic must hold every word of the search text.
        mwsAllWords = 0
        ' A topic holding any one of the words is found.
        mwsAnyWord = 1
    End Enum

    ''' <summary>
    ''' The index of the topic last chosen; choosing it again navigates no more. The host resets it
    ''' to -1 on every visit of the Search tab, a new search does too.
    ''' </summary>
    Public Shared mlngPrevIndex As Integer = -1

    Public Event navigatepage(ByVal spath As String, ByVal sbookmark As String)
    Public Event evtResultItemSelected(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtNewKBLinkAddedToFavorites(ByVal Sender As Object, ByVal e As System.EventArgs)

    Private mblnShowAdvancedPage As Boolean
    Private mblnShowHitResultByRelease As Boolean
    Private mblnShowResultGrid As Boolean = True
    Private mintHitHighlightColor As Integer
    Private mcolHideAreas As Collection
    Private mstrTargetFrame As String
    Private mobjWebBrowser As Object

    ' Every keyword of the searched booksets (InitialLoad)
    Private mcolKeywords As New List(Of String)
    ' The topics of the last search, in the order shown
    Private mcolResults As List(Of CSearchResult)
    ' Set by stopSearch; the search looks at it between words and booksets.
    Private mblnStopSearch As Boolean

    Public Sub New()
        MyBase.New()
        If objResource Is Nothing Then SetResource()
        InitializeComponent()
        LoadResources()
    End Sub

    Private Sub LoadResources()
        Try
            lblSearch.Text = gstrGetString(gSTR_TYPE_KEYWORD)
            cmdSearch.Text = gstrGetString(gSTR_SEARCH)
            fraAdvanced.Text = gstrGetString(gSTR_SEARCH_OPTIONS)
            chkMatchCase.Text = gstrGetString(gSTR_MATCH_CASE)
            chkExactPhrase.Text = gstrGetString(gSTR_EXACT_PHRASE)
            chkAnyWord.Text = gstrGetString(gSTR_ANY_WORD)
            lblTopics.Text = gstrGetString(gSTR_SELECT_TOPIC)
            colTitle.Text = gstrGetString(gSTR_TITLE)
            colBookset.Text = gstrGetString(gSTR_BOOKSET)
            colHits.Text = gstrGetString(gSTR_HITS)
            mnuAddToFavorites.Text = gstrGetString(gSTR_ADD_TO_FAVORITES)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::LoadResources")
        End Try
    End Sub

#Region "Properties..."
    ' The topics hold the words of the search text as that phrase (in their page's text).
    Public Property ExactPhrase() As Boolean
        Get
            ExactPhrase = chkExactPhrase.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkExactPhrase.Checked = Value
        End Set
    End Property

    ' Words are compared with their case.
    Public Property MatchCase() As Boolean
        Get
            MatchCase = chkMatchCase.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkMatchCase.Checked = Value
        End Set
    End Property

    Public Property MultiWordSearch() As enumMultiWordSearchOption
        Get
            If chkAnyWord.Checked Then MultiWordSearch = enumMultiWordSearchOption.mwsAnyWord Else MultiWordSearch = enumMultiWordSearchOption.mwsAllWords
        End Get
        Set(ByVal Value As enumMultiWordSearchOption)
            chkAnyWord.Checked = (Value = enumMultiWordSearchOption.mwsAnyWord)
        End Set
    End Property

    ' Shows the search options (match case, exact phrase, any word) on the tab.
    Public Property ShowAdvancedPage() As Boolean
        Get
            ShowAdvancedPage = mblnShowAdvancedPage
        End Get
        Set(ByVal Value As Boolean)
            mblnShowAdvancedPage = Value
            fraAdvanced.Visible = Value
        End Set
    End Property

    ' Lists the topics by bookset (release), each bookset's by hits.
    Public Property ShowHitResultByRelease() As Boolean
        Get
            ShowHitResultByRelease = mblnShowHitResultByRelease
        End Get
        Set(ByVal Value As Boolean)
            mblnShowHitResultByRelease = Value
        End Set
    End Property

    ' The topics as a grid with title, bookset and hits; else their titles only.
    Public Property ShowResultGrid() As Boolean
        Get
            ShowResultGrid = mblnShowResultGrid
        End Get
        Set(ByVal Value As Boolean)
            mblnShowResultGrid = Value
        End Set
    End Property

    ' The booksets not searched; Nothing searches all.
    Public Property HideAreas() As Collection
        Get
            HideAreas = mcolHideAreas
        End Get
        Set(ByVal Value As Collection)
            mcolHideAreas = Value
        End Set
    End Property

    ' The OLE colour of the hit counts.
    Public Property HitHighlightColor() As Integer
        Get
            HitHighlightColor = mintHitHighlightColor
        End Get
        Set(ByVal Value As Integer)
            mintHitHighlightColor = Value
        End Set
    End Property

    ' Kept for the host; the topics are shown through navigatepage.
    Public Property TargetFrame() As String
        Get
            TargetFrame = mstrTargetFrame
        End Get
        Set(ByVal Value As String)
            mstrTargetFrame = Value
        End Set
    End Property

    ' Kept for the host; the topics are shown through navigatepage.
    Public WriteOnly Property WebBrowserControl() As Object
        Set(ByVal Value As Object)
            mobjWebBrowser = Value
        End Set
    End Property
#End Region

#Region "Methods..."
    ''' <summary>
    ''' Reads the user's search preferences and the keywords of the booksets searched; clears the
    ''' search text and the topics.
    ''' </summary>
    Public Sub InitialLoad()
        Try
            RefreshProperties()
            mcolKeywords = gcolKeywords(gcolSearchedKBs(mcolHideAreas))
            mcolResults = Nothing
            ShowResults()
            txtSearch.Text = vbNullString
            SearchString(vbNullString)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::InitialLoad")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the keyword list with the keywords that start with vstrSearch (as text); "" lists
    ''' them all.
    ''' </summary>
    Public Sub SearchString(ByVal vstrSearch As String)
        Try
            lstKeywords.BeginUpdate()
            lstKeywords.Items.Clear()
            For Each strWord As String In mcolKeywords
                If Len(vstrSearch) = 0 OrElse StrComp(Strings.Left(strWord, Len(vstrSearch)), vstrSearch, CompareMethod.Text) = 0 Then
                    lstKeywords.Items.Add(strWord)
                End If
            Next
            lstKeywords.EndUpdate()
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::SearchString")
        End Try
    End Sub

    ''' <summary>
    ''' Searches the booksets for vstrSearchWord and lists the topics found. An empty word is
    ''' refused with a message.
    ''' </summary>
    Public Sub initiateSearch(ByVal vstrSearchWord As String)
        Dim astrWords() As String
        Dim varKB As Object

        Try
            If txtSearch.Text <> vstrSearchWord Then txtSearch.Text = vstrSearchWord
            If Trim(vstrSearchWord) = vbNullString Then
                MsgBox(gstrGetString(gSTR_ENTER_WORD), MsgBoxStyle.Information, gstrGetString(gSTR_SEARCH))
                Exit Sub
            End If

            ' Each word is looked up (the index holds single words).
            astrWords = Split(Trim(vstrSearchWord), " ")
            astrWords = Array.FindAll(astrWords, Function(s) s <> "")

            mblnStopSearch = False
            mlngPrevIndex = -1
            mcolResults = New List(Of CSearchResult)
            For Each varKB In gcolSearchedKBs(mcolHideAreas)
                If mblnStopSearch Then Exit For
                SearchKB(CStr(varKB), astrWords)
            Next
            ShowResults()
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::initiateSearch")
        End Try
    End Sub

    ' Stops a search under way; the topics found so far are listed.
    Public Sub stopSearch()
        mblnStopSearch = True
    End Sub

    ''' <summary>
    ''' Applies the user's search preferences (KB_SearchProperties saves them) and lists the
    ''' topics again with them.
    ''' </summary>
    Public Sub RefreshProperties()
        Try
            Dim objSearch As New KB_Utilities.CSearch

            MatchCase = objSearch.MatchCase
            ExactPhrase = objSearch.ExactPhrase
            MultiWordSearch = objSearch.MultiWordSearch
            ShowResultGrid = objSearch.ShowResultGrid
            ShowHitResultByRelease = objSearch.ShowHitResultByRelease
            HitHighlightColor = objSearch.HitHighlightColor
            HideAreas = objSearch.HideKB
            lstKeywords.Visible = objSearch.ShowKeywordIndexGrid
            ShowResults()
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::RefreshProperties")
        End Try
    End Sub

    Public Sub ChangeFont(ByVal intFontSize As Short, ByVal strFontName As String, ByVal blnBold As Boolean, ByVal blnItalic As Boolean)
        Try
            Dim intStyle As FontStyle = FontStyle.Regular
            If blnBold Then intStyle = intStyle Or FontStyle.Bold
            If blnItalic Then intStyle = intStyle Or FontStyle.Italic
            Me.Font = New Font(strFontName, intFontSize, intStyle)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::ChangeFont")
        End Try
    End Sub

    ' lngColor is an OLE colour.
    Public Sub ChangeColor(ByVal lngColor As Integer)
        Try
            Me.BackColor = ColorTranslator.FromOle(lngColor)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::ChangeColor")
        End Try
    End Sub
#End Region

#Region "Search..."
    ' Adds the topics of one bookset that hold the words (all of them, or any with mwsAnyWord;
    ' with ExactPhrase all of them, as that phrase in the page).
    Private Sub SearchKB(ByVal vstrKB As String, ByVal vastrWords() As String)
        Dim strFolder As String
        Dim strPath As String
        Dim strBookmark As String
        Dim dicHits As New Dictionary(Of String, Integer)
        Dim dicWords As New Dictionary(Of String, Integer)
        Dim dicTitles As Dictionary(Of String, String())
        Dim objResult As CSearchResult

        strFolder = gstrSearchWordsFolder(vstrKB)
        If strFolder = "" OrElse Not Directory.Exists(strFolder) Then Exit Sub
        For Each strWord As String In vastrWords
            ' Lets stopSearch be clicked.
            Application.DoEvents()
            If mblnStopSearch Then Exit Sub
            For Each objHit As KeyValuePair(Of String, Integer) In gdicWordHits(strFolder, strWord, MatchCase)
                If Not dicHits.ContainsKey(objHit.Key) Then
                    dicHits.Add(objHit.Key, 0)
                    dicWords.Add(objHit.Key, 0)
                End If
                dicHits(objHit.Key) = dicHits(objHit.Key) + objHit.Value
                dicWords(objHit.Key) = dicWords(objHit.Key) + 1
            Next
        Next

        dicTitles = gdicTitles(strFolder)
        For Each strFile As String In dicHits.Keys
            If (MultiWordSearch = enumMultiWordSearchOption.mwsAllWords Or ExactPhrase) And dicWords(strFile) < vastrWords.Length Then Continue For
            objResult = New CSearchResult
            objResult.KB = vstrKB
            objResult.DocPath = strFile
            objResult.Hits = dicHits(strFile)
            If dicTitles.ContainsKey(strFile) Then
                objResult.Title = dicTitles(strFile)(0)
                objResult.Link = dicTitles(strFile)(1)
            Else
                objResult.Title = Mid(strFile, InStrRev(strFile, "\") + 1)
                objResult.Link = ""
            End If
            If ExactPhrase Then
                GetDocument(objResult, strPath, strBookmark)
                If Not gblnHoldsPhrase(strPath, Join(vastrWords, " "), MatchCase) Then Continue For
            End If
            mcolResults.Add(objResult)
        Next
    End Sub

    ' Most hits first (within each bookset with ShowHitResultByRelease), then by title.
    Private Function intCompareResults(ByVal vobjFirst As CSearchResult, ByVal vobjSecond As CSearchResult) As Integer
        If mblnShowHitResultByRelease Then
            intCompareResults = StrComp(vobjFirst.KB, vobjSecond.KB, CompareMethod.Text)
            If intCompareResults <> 0 Then Exit Function
        End If
        intCompareResults = vobjSecond.Hits.CompareTo(vobjFirst.Hits)
        If intCompareResults = 0 Then intCompareResults = StrComp(vobjFirst.Title, vobjSecond.Title, CompareMethod.Text)
    End Function

    Private Sub ShowResults()
        Dim objItem As ListViewItem

        lvwResults.BeginUpdate()
        lvwResults.Items.Clear()
        If mblnShowResultGrid Then lvwResults.View = View.Details Else lvwResults.View = View.List
        lblStatus.Text = vbNullString
        If Not mcolResults Is Nothing Then
            mcolResults.Sort(AddressOf intCompareResults)
            For Each objResult As CSearchResult In mcolResults
                objItem = New ListViewItem(objResult.Title)
                objItem.SubItems.Add(objResult.KB)
                objItem.SubItems.Add(CStr(objResult.Hits))
                objItem.UseItemStyleForSubItems = False
                objItem.SubItems(2).ForeColor = ColorTranslator.FromOle(mintHitHighlightColor)
                objItem.Tag = objResult
                lvwResults.Items.Add(objItem)
            Next
            lblStatus.Text = gstrGetString(gSTR_TOPICS_FOUND) & " " & mcolResults.Count
        End If
        lvwResults.EndUpdate()
        mlngPrevIndex = -1
    End Sub

    ' The document of a topic as a full path and its bookmark ("#..." or "").
    Private Sub GetDocument(ByVal vobjResult As CSearchResult, ByRef rstrPath As String, ByRef rstrBookmark As String)
        rstrBookmark = vbNullString
        If vobjResult.KB <> gstrMY_FAVORITES Then
            rstrPath = New KB_Utilities.CKBContentRepositories().GetKBLocationPath(vobjResult.KB) & vobjResult.DocPath
            Exit Sub
        End If
        ' A favourite's document as the favourites repository resolves it (a full path or one
        ' in the favourites folder), with its bookmark.
        rstrPath = ""
        If vobjResult.Link <> "" Then rstrPath = New KB_Utilities.CFavOCXRepository().GetCompleteFilePath(gstrMY_FAVORITES & gstrLINK_SEPARATOR & vobjResult.Link)
        If rstrPath = "" Then rstrPath = New KB_Utilities.CFavorites().Location & vobjResult.DocPath
        If InStr(rstrPath, "#") > 0 Then
            rstrBookmark = Mid(rstrPath, InStr(rstrPath, "#"))
            rstrPath = Strings.Left(rstrPath, InStr(rstrPath, "#") - 1)
        End If
    End Sub
#End Region

#Region "Control Events..."
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        SearchString(txtSearch.Text)
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            initiateSearch(txtSearch.Text)
        End If
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        initiateSearch(txtSearch.Text)
    End Sub

    Private Sub lstKeywords_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstKeywords.DoubleClick
        If Not lstKeywords.SelectedItem Is Nothing Then initiateSearch(CStr(lstKeywords.SelectedItem))
    End Sub

    ''' <summary>
    ''' Choosing a topic shows its document: navigatepage with the full path, then
    ''' evtResultItemSelected.
    ''' </summary>
    Private Sub lvwResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwResults.SelectedIndexChanged
        Dim strPath As String
        Dim strBookmark As String

        Try
            If lvwResults.SelectedIndices.Count = 0 Then Exit Sub
            If lvwResults.SelectedIndices(0) = mlngPrevIndex Then Exit Sub
            mlngPrevIndex = lvwResults.SelectedIndices(0)
            GetDocument(CType(lvwResults.SelectedItems(0).Tag, CSearchResult), strPath, strBookmark)
            RaiseEvent navigatepage(strPath, strBookmark)
            RaiseEvent evtResultItemSelected(Me, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::lvwResults_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen topic of a bookset to the favourites by its link ("Set@kb@Book@kb@...").
    ''' A favourite, or a topic the titles do not link, is not added.
    ''' </summary>
    Private Sub mnuAddToFavorites_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddToFavorites.Click
        Dim objResult As CSearchResult

        Try
            If lvwResults.SelectedItems.Count = 0 Then Exit Sub
            objResult = CType(lvwResults.SelectedItems(0).Tag, CSearchResult)
            If objResult.KB = gstrMY_FAVORITES Or objResult.Link = "" Then Exit Sub
            If New KB_Utilities.CFavOCXRepository().AddNodeToFav(objResult.KB & gstrLINK_SEPARATOR & objResult.Link) Then
                RaiseEvent evtNewKBLinkAddedToFavorites(Me, Nothing)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchOCX::mnuAddToFavorites_Click")
        End Try
    End Sub
#End Region

End Class
