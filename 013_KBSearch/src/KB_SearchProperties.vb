Option Strict Off
Option Explicit On

''' <summary>
''' The search preferences page (item 0 of the Preferences tab): which booksets show in Contents
''' and which are searched, and the search options. Save stores them per user (CContent.HideKB,
''' CSearch) and tells the host what changed: evtLoadTree (Contents), evtSearchLoadBookSetsSearchWords
''' (booksets searched), evtSearchLoadOtherSetting (options).
''' </summary>
Public Class KB_SearchProperties
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised only by cmdSave_Click, after the changed values have been stored, so a handler that
    ''' reads CContent or CSearch sees the new ones.
    ''' </summary>
    Public Event evtLoadTree(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtSearchLoadOtherSetting(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event evtSearchLoadBookSetsSearchWords(ByVal Sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Held here as an OLE colour because no check box carries it; Save compares it with
    ''' CSearch.HitHighlightColor.
    ''' </summary>
    Private mintHitHighlightColor As Integer
    ''' <summary>
    ''' Set only by chkList_ItemCheck outside loading, and cleared by InitialLoad and Save. Save
    ''' does not rely on it: it compares against the stored preferences instead.
    ''' </summary>
    Private mblnIsKBModified As Boolean
    ' Set while InitialLoad fills the lists, so their checks count as no change.
    Private mblnLoading As Boolean

    Public Sub New()
        MyBase.New()
        ' objResource is loaded once, before LoadResources asks gstrGetString for the captions.
        If objResource Is Nothing Then SetResource()
        InitializeComponent()
        LoadResources()
    End Sub

    ''' <summary>
    ''' If one caption fails, the captions after it keep their designer text and the error is shown
    ''' as a message.
    ''' </summary>
    Private Sub LoadResources()
        Try
            grbContents.Text = gstrGetString(gSTR_SHOW_IN_CONTENTS)
            grbSearchIn.Text = gstrGetString(gSTR_SEARCH_IN)
            grbOptions.Text = gstrGetString(gSTR_SEARCH_OPTIONS)
            chkMatchCase.Text = gstrGetString(gSTR_MATCH_CASE)
            chkExactPhrase.Text = gstrGetString(gSTR_EXACT_PHRASE)
            chkAnyWord.Text = gstrGetString(gSTR_ANY_WORD)
            chkShowResultGrid.Text = gstrGetString(gSTR_RESULT_GRID)
            chkShowHitByRelease.Text = gstrGetString(gSTR_HITS_BY_RELEASE)
            chkShowKeywordIndex.Text = gstrGetString(gSTR_KEYWORD_INDEX)
            lblHitColor.Text = gstrGetString(gSTR_HIT_COLOR)
            cmdHitColor.Text = gstrGetString(gSTR_CHANGE)
            cmdSave.Text = gstrGetString(gSTR_SAVE_SETTINGS)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchProperties::LoadResources")
        End Try
    End Sub

#Region "Properties..."
    ' The booksets unchecked under "Show in Contents"; set, it unchecks those named (Nothing none).
    Public Property HideContentAreas() As Collection
        Get
            ' Builds a new Collection on each read, so changing the returned collection does not
            ' change the list.
            HideContentAreas = mcolUnchecked(chkContents)
        End Get
        Set(ByVal Value As Collection)
            ' Every item not named is checked. Names that match no item are ignored.
            SetUnchecked(chkContents, Value)
        End Set
    End Property

    ' The booksets unchecked under "Search in"; set, it unchecks those named (Nothing none).
    Public Property HideSearchAreas() As Collection
        Get
            HideSearchAreas = mcolUnchecked(chkSearchSets)
        End Get
        Set(ByVal Value As Collection)
            SetUnchecked(chkSearchSets, Value)
        End Set
    End Property

    ' An OLE colour, shown in the sample.
    Public Property HitHighlightColor() As Integer
        Get
            HitHighlightColor = mintHitHighlightColor
        End Get
        Set(ByVal Value As Integer)
            mintHitHighlightColor = Value
            ' Keeps the sample in step with the value, so the colour dialog and the sample always
            ' agree.
            lblHitColorSample.BackColor = ColorTranslator.FromOle(Value)
        End Set
    End Property

    ' True once the user changes a bookset check; Save clears it.
    Public Property IsKBModified() As Boolean
        Get
            IsKBModified = mblnIsKBModified
        End Get
        Set(ByVal Value As Boolean)
            mblnIsKBModified = Value
        End Set
    End Property

    Public Property ShowHitResultByRelease() As Boolean
        Get
            ShowHitResultByRelease = chkShowHitByRelease.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkShowHitByRelease.Checked = Value
        End Set
    End Property

    Public Property ShowKeywordIndexGrid() As Boolean
        Get
            ShowKeywordIndexGrid = chkShowKeywordIndex.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkShowKeywordIndex.Checked = Value
        End Set
    End Property

    Public Property ShowResultGrid() As Boolean
        Get
            ShowResultGrid = chkShowResultGrid.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkShowResultGrid.Checked = Value
        End Set
    End Property
#End Region

#Region "Methods..."
    ''' <summary>
    ''' Lists the available booksets ("My Favorites" first) and shows the stored preferences.
    ''' </summary>
    Public Sub InitialLoad()
        Dim objContent As New KB_Utilities.CContent
        Dim objSearch As New KB_Utilities.CSearch
        Dim varKB As Object

        Try
            ' Adding checked items and setting the stored checks raise ItemCheck; this flag makes
            ' those count as no change. Finally clears it even when loading fails.
            mblnLoading = True
            chkContents.Items.Clear()
            chkSearchSets.Items.Clear()
            ' Every available bookset starts checked. A stored hidden name with no matching item
            ' is dropped, so HideContentAreas and HideSearchAreas no longer return it.
            For Each varKB In New KB_Utilities.CKBContentRepositories().GetAvailableProducts()
                chkContents.Items.Add(CStr(varKB), True)
                chkSearchSets.Items.Add(CStr(varKB), True)
            Next
            HideContentAreas = objContent.HideKB
            HideSearchAreas = objSearch.HideKB
            chkMatchCase.Checked = objSearch.MatchCase
            chkExactPhrase.Checked = objSearch.ExactPhrase
            ' The stored option is an enum value; only mwsAnyWord checks the box.
            chkAnyWord.Checked = (objSearch.MultiWordSearch = KB_SearchOCX.enumMultiWordSearchOption.mwsAnyWord)
            ShowResultGrid = objSearch.ShowResultGrid
            ShowHitResultByRelease = objSearch.ShowHitResultByRelease
            ShowKeywordIndexGrid = objSearch.ShowKeywordIndexGrid
            HitHighlightColor = objSearch.HitHighlightColor
            ' Cleared after loading, so a freshly shown page counts as unmodified.
            IsKBModified = False
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchProperties::InitialLoad")
        Finally
            mblnLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Bold and italic are combined as flags, so both together give Bold Or Italic; neither gives
    ''' Regular.
    ''' </summary>
    Public Sub ChangeFont(ByVal intFontSize As Short, ByVal strFontName As String, ByVal blnBold As Boolean, ByVal blnItalic As Boolean)
        Try
            Dim intStyle As FontStyle = FontStyle.Regular
            If blnBold Then intStyle = intStyle Or FontStyle.Bold
            If blnItalic Then intStyle = intStyle Or FontStyle.Italic
            Me.Font = New Font(strFontName, intFontSize, intStyle)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchProperties::ChangeFont")
        End Try
    End Sub

    ' lngColor is an OLE colour.
    Public Sub ChangeColor(ByVal lngColor As Integer)
        Try
            ' FromOle turns the OLE value into a Color. An invalid value raises an error, which is
            ' reported as a message.
            Me.BackColor = ColorTranslator.FromOle(lngColor)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchProperties::ChangeColor")
        End Try
    End Sub
#End Region

#Region "Helpers..."
    ''' <summary>
    ''' Walks the items in list order. An empty list gives an empty Collection, not Nothing.
    ''' </summary>
    Private Function mcolUnchecked(ByVal vobjList As CheckedListBox) As Collection
        Dim i As Integer
        mcolUnchecked = New Collection
        For i = 0 To vobjList.Items.Count - 1
            If Not vobjList.GetItemChecked(i) Then mcolUnchecked.Add(CStr(vobjList.Items(i)))
        Next
    End Function

    ''' <summary>
    ''' For example, items A, B, C with hidden {"b"} leave A and C checked and B unchecked. Nothing
    ''' checks every item. Each change raises ItemCheck, which is why InitialLoad sets mblnLoading.
    ''' </summary>
    Private Sub SetUnchecked(ByVal vobjList As CheckedListBox, ByVal vcolHidden As Collection)
        Dim i As Integer
        Dim blnHidden As Boolean
        For i = 0 To vobjList.Items.Count - 1
            blnHidden = False
            If Not vcolHidden Is Nothing Then
                ' Compared as text, as 007 reads the hidden list.
                For Each varHidden As Object In vcolHidden
                    ' The loop keeps running after a match; blnHidden only goes from False to
                    ' True.
                    If StrComp(CStr(vobjList.Items(i)), CStr(varHidden), CompareMethod.Text) = 0 Then blnHidden = True
                Next
            End If
            vobjList.SetItemChecked(i, Not blnHidden)
        Next
    End Sub
#End Region

#Region "Control Events..."
    ''' <summary>
    ''' Handles both lists. Any user check marks the page modified, even one later undone.
    ''' </summary>
    Private Sub chkList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkContents.ItemCheck, chkSearchSets.ItemCheck
        If Not mblnLoading Then mblnIsKBModified = True
    End Sub

    Private Sub cmdHitColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHitColor.Click
        Try
            ' The dialog opens on the current colour. Cancel leaves the colour unchanged.
            ColorDialog.Color = ColorTranslator.FromOle(mintHitHighlightColor)
            ' ToOle converts the choice back, so the property and the stored value stay OLE
            ' colours.
            If ColorDialog.ShowDialog() = DialogResult.OK Then HitHighlightColor = ColorTranslator.ToOle(ColorDialog.Color)
        Catch ex As Exception
            MsgBox(ex.Message, , "KB_SearchProperties::cmdHitColor_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Stores what differs from the stored preferences and raises the event of each part that
    ''' changed.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim objContent As New KB_Utilities.CContent
        Dim objSearch As New KB_Utilities.CSearch
        Dim blnContents As Boolean
        Dim blnSearchSets As Boolean
        Dim blnOptions As Boolean
        Dim intMultiWord As Integer

        Try
            ' Maps the box the same way as KB_SearchOCX.MultiWordSearch, so the result compares
            ' directly with the stored option.
            If chkAnyWord.Checked Then intMultiWord = KB_SearchOCX.enumMultiWordSearchOption.mwsAnyWord Else intMultiWord = KB_SearchOCX.enumMultiWordSearchOption.mwsAllWords
            ' Comparing with the stored lists, not IsKBModified, means checking and then
            ' unchecking a bookset stores nothing and raises no event.
            blnContents = Not gblnSameList(HideContentAreas, objContent.HideKB)
            blnSearchSets = Not gblnSameList(HideSearchAreas, objSearch.HideKB)
            ' Any one differing option stores every option at once. Or evaluates every comparison.
            blnOptions = chkMatchCase.Checked <> objSearch.MatchCase Or chkExactPhrase.Checked <> objSearch.ExactPhrase _
                Or intMultiWord <> objSearch.MultiWordSearch Or ShowResultGrid <> objSearch.ShowResultGrid _
                Or ShowHitResultByRelease <> objSearch.ShowHitResultByRelease Or ShowKeywordIndexGrid <> objSearch.ShowKeywordIndexGrid _
                Or mintHitHighlightColor <> objSearch.HitHighlightColor

            ' Each part is written only when it differs, and all writes happen before any event.
            If blnContents Then objContent.HideKB = HideContentAreas
            If blnSearchSets Then objSearch.HideKB = HideSearchAreas
            If blnOptions Then
                objSearch.MatchCase = chkMatchCase.Checked
                objSearch.ExactPhrase = chkExactPhrase.Checked
                objSearch.MultiWordSearch = intMultiWord
                objSearch.ShowResultGrid = ShowResultGrid
                objSearch.ShowHitResultByRelease = ShowHitResultByRelease
                objSearch.ShowKeywordIndexGrid = ShowKeywordIndexGrid
                objSearch.HitHighlightColor = mintHitHighlightColor
            End If
            ' Cleared whether or not anything differed.
            IsKBModified = False

            ' Events follow in this order: Contents tree, then searched booksets, then options. A
            ' host that reloads the search tab on both of the last two will do so twice.
            If blnContents Then RaiseEvent evtLoadTree(Me, Nothing)
            If blnSearchSets Then RaiseEvent evtSearchLoadBookSetsSearchWords(Me, Nothing)
            If blnOptions Then RaiseEvent evtSearchLoadOtherSetting(Me, Nothing)
        Catch ex As Exception
            ' An error partway through leaves the parts already written stored. No event is
            ' raised, and IsKBModified is not cleared.
            MsgBox(ex.Message, , "KB_SearchProperties::cmdSave_Click")
        End Try
    End Sub
#End Region

End Class
