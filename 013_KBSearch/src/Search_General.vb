Option Strict Off
Option Explicit On
' Shared by the Search tab (KB_SearchOCX) and the search preferences page (KB_SearchProperties):
' the string table and the reading of the search index that 003's indexer writes for each
' bookset under <Server>\Docs\<set>\Search_Words\ (and cFavSearchWords for the favourites
' under <Favorites>\Search_Words\):
'   KB_Master.XML        <KeyWords t_words="n"><Keyword word="w"/></KeyWords>
'   KB_Titles.xml        <FileTitlesLink><FT F="file" T="title" L="link"/></FileTitlesLink>
'   <folder>\<NAME>.xml  <SearchList><SrchItem word="w" t_hits="n">
'                          <ItemNode type="ext" t_hits="n">file</ItemNode></SrchItem></SearchList>
' "file" is the document's path under its bookset folder ("KB_Help\searching.htm"), "link" the
' acro link below the bookset ("KB_Help@kb@Navigating Content").
Module Search_General

    ''' <summary>
    ''' Stays Nothing until SetResource succeeds.
    ''' </summary>
    Public objResource As Honeywell.International.Resources

    Public Const gstrRC_DOTNET As String = "RC\DotNet"
    Public Const gstrSEARCH_TABLE As String = "KB_SearchWCL"
    Public Const gstrMY_FAVORITES As String = "My Favorites"
    Public Const gstrLINK_SEPARATOR As String = "@kb@"
    Public Const gstrSEARCH_WORDS As String = "Search_Words\"

    ' String ids of KB_SearchWCL
    Public Const gSTR_TYPE_KEYWORD As Integer = 6001
    Public Const gSTR_SEARCH As Integer = 6002
    Public Const gSTR_SELECT_TOPIC As Integer = 6003
    Public Const gSTR_TITLE As Integer = 6004
    Public Const gSTR_BOOKSET As Integer = 6005
    Public Const gSTR_HITS As Integer = 6006
    Public Const gSTR_ADD_TO_FAVORITES As Integer = 6007
    Public Const gSTR_TOPICS_FOUND As Integer = 6008
    Public Const gSTR_ENTER_WORD As Integer = 6009
    Public Const gSTR_SEARCH_OPTIONS As Integer = 6011
    Public Const gSTR_MATCH_CASE As Integer = 6012
    Public Const gSTR_EXACT_PHRASE As Integer = 6013
    Public Const gSTR_ANY_WORD As Integer = 6014
    Public Const gSTR_SHOW_IN_CONTENTS As Integer = 6020
    Public Const gSTR_SEARCH_IN As Integer = 6021
    Public Const gSTR_RESULT_GRID As Integer = 6022
    Public Const gSTR_HITS_BY_RELEASE As Integer = 6023
    Public Const gSTR_KEYWORD_INDEX As Integer = 6024
    Public Const gSTR_HIT_COLOR As Integer = 6025
    Public Const gSTR_CHANGE As Integer = 6026
    Public Const gSTR_SAVE_SETTINGS As Integer = 6027

    ''' <summary>
    ''' Call this before any code reads strings through objResource.
    ''' </summary>
    Public Sub SetResource()
        Try
            Dim objWCL As New KB_Utilities.CHKLMKBuilder
            ' ClientPath ends with a separator: "C:\KB\" gives "C:\KB\RC\DotNet".
            objResource = New Honeywell.International.Resources(gstrSEARCH_TABLE, objWCL.ClientPath & gstrRC_DOTNET)
        Catch ex As Exception
            MsgBox("KB_Search:SetResource - " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Function gstrGetString(ByVal vintID As Integer) As String
        gstrGetString = objResource.getString("str" & vintID.ToString)
    End Function

    ' The booksets searched: the available products ("My Favorites" first) less those named in
    ' vcolHidden (compared as text, as 007 compares its hidden list); Nothing hides none.
    Public Function gcolSearchedKBs(ByVal vcolHidden As Collection) As Collection
        Dim varKB As Object
        Dim varHidden As Object
        Dim blnHidden As Boolean

        gcolSearchedKBs = New Collection
        For Each varKB In New KB_Utilities.CKBContentRepositories().GetAvailableProducts()
            blnHidden = False
            If Not vcolHidden Is Nothing Then
                For Each varHidden In vcolHidden
                    If StrComp(CStr(varKB), CStr(varHidden), CompareMethod.Text) = 0 Then blnHidden = True
                Next
            End If
            If Not blnHidden Then gcolSearchedKBs.Add(CStr(varKB))
        Next
    End Function

    ' True when both lists name the same booksets (as text, in any order); Nothing is empty.
    Public Function gblnSameList(ByVal vcolFirst As Collection, ByVal vcolSecond As Collection) As Boolean
        Dim varFirst As Object
        Dim varSecond As Object
        Dim blnFound As Boolean

        If vcolFirst Is Nothing Then vcolFirst = New Collection
        If vcolSecond Is Nothing Then vcolSecond = New Collection
        If vcolFirst.Count <> vcolSecond.Count Then Return False
        For Each varFirst In vcolFirst
            blnFound = False
            For Each varSecond In vcolSecond
                If StrComp(CStr(varFirst), CStr(varSecond), CompareMethod.Text) = 0 Then blnFound = True
            Next
            If Not blnFound Then Return False
        Next
        Return True
    End Function

    ' The Search_Words folder of a bookset (trailing separator); "" for the favourites before
    ' the user has any.
    Public Function gstrSearchWordsFolder(ByVal vstrKB As String) As String
        Dim strFavorites As String
        If vstrKB = gstrMY_FAVORITES Then
            strFavorites = New KB_Utilities.CFavorites().Location
            If strFavorites = "" Then Return ""
            Return strFavorites & gstrSEARCH_WORDS
        End If
        Return New KB_Utilities.CKBContentRepositories().GetKBLocationPath(vstrKB) & gstrSEARCH_WORDS
    End Function

    ' The XML file read through a stream; Nothing when it is missing.
    Public Function gobjLoadXml(ByVal vstrFile As String) As XmlDocument
        gobjLoadXml = Nothing
        If Not File.Exists(vstrFile) Then Exit Function
        gobjLoadXml = New XmlDocument
        gobjLoadXml.XmlResolver = Nothing
        Using objStream As New FileStream(vstrFile, FileMode.Open, FileAccess.Read)
            gobjLoadXml.Load(objStream)
        End Using
    End Function

    ' The keywords of the booksets' KB_Master.XML, each once (as text) and sorted as text.
    Public Function gcolKeywords(ByVal vcolKBs As Collection) As List(Of String)
        Dim objDoc As XmlDocument
        Dim objKeyword As XmlElement
        Dim varKB As Object
        Dim strFolder As String
        Dim strWord As String
        Dim objSeen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        gcolKeywords = New List(Of String)
        For Each varKB In vcolKBs
            strFolder = gstrSearchWordsFolder(CStr(varKB))
            If strFolder = "" Then Continue For
            objDoc = gobjLoadXml(strFolder & "KB_Master.XML")
            If objDoc Is Nothing Then Continue For
            For Each objKeyword In objDoc.SelectNodes("/KeyWords/Keyword")
                strWord = objKeyword.GetAttribute("word")
                If Trim(strWord) <> "" AndAlso objSeen.Add(strWord) Then gcolKeywords.Add(strWord)
            Next
        Next
        gcolKeywords.Sort(StringComparer.CurrentCultureIgnoreCase)
    End Function

    ' The titles of a Search_Words folder: file -> {title, link}; the first entry of a file wins.
    Public Function gdicTitles(ByVal vstrFolder As String) As Dictionary(Of String, String())
        Dim objDoc As XmlDocument
        Dim objTitle As XmlElement

        gdicTitles = New Dictionary(Of String, String())
        objDoc = gobjLoadXml(vstrFolder & "KB_Titles.xml")
        If objDoc Is Nothing Then Exit Function
        For Each objTitle In objDoc.SelectNodes("/FileTitlesLink/FT")
            If Not gdicTitles.ContainsKey(objTitle.GetAttribute("F")) Then
                gdicTitles.Add(objTitle.GetAttribute("F"), New String() {objTitle.GetAttribute("T"), objTitle.GetAttribute("L")})
            End If
        Next
    End Function

    ' The files that hold vstrWord in a Search_Words folder, each with its number of hits.
    ' vblnMatchCase compares the word's case too; else every spelling of it counts.
    Public Function gdicWordHits(ByVal vstrFolder As String, ByVal vstrWord As String, ByVal vblnMatchCase As Boolean) As Dictionary(Of String, Integer)
        Dim objDoc As XmlDocument
        Dim objItem As XmlElement
        Dim objNode As XmlElement
        Dim strWord As String
        Dim strFile As String
        Dim intCompare As CompareMethod
        Dim dicHits As New Dictionary(Of String, Integer)

        gdicWordHits = dicHits
        objDoc = gobjLoadXml(mstrWordFile(vstrFolder, vstrWord))
        If objDoc Is Nothing Then Exit Function
        ' SrchItem holds the word escaped once more than the indexed text (clsTextToXML escapes
        ' it before its writer does), so the search word is escaped the same way.
        strWord = mstrEscape(vstrWord)
        If vblnMatchCase Then intCompare = CompareMethod.Binary Else intCompare = CompareMethod.Text
        For Each objItem In objDoc.SelectNodes("/SearchList/SrchItem")
            If StrComp(objItem.GetAttribute("word"), strWord, intCompare) = 0 Then
                For Each objNode In objItem.SelectNodes("ItemNode")
                    strFile = Trim(objNode.InnerText)
                    If Not dicHits.ContainsKey(strFile) Then dicHits.Add(strFile, 0)
                    dicHits(strFile) = dicHits(strFile) + CInt(Val(objNode.GetAttribute("t_hits")))
                Next
            End If
        Next
    End Function

    ' True when the document's text (tags dropped, entities decoded, white space folded) holds
    ' the phrase between word boundaries; vblnMatchCase compares its case too.
    Public Function gblnHoldsPhrase(ByVal vstrFile As String, ByVal vstrPhrase As String, ByVal vblnMatchCase As Boolean) As Boolean
        Dim strText As String
        Dim intOptions As RegexOptions = RegexOptions.None

        If Not File.Exists(vstrFile) Then Return False
        strText = WebUtility.HtmlDecode(Regex.Replace(File.ReadAllText(vstrFile), "<[^>]*>", " "))
        strText = Regex.Replace(strText, "\s+", " ")
        If Not vblnMatchCase Then intOptions = RegexOptions.IgnoreCase
        gblnHoldsPhrase = Regex.IsMatch(strText, "(?<!\w)" & Regex.Escape(vstrPhrase) & "(?!\w)", intOptions)
    End Function

    ' The word file of vstrWord under a bookset's Search_Words folder, as the indexer names it.
    Private Function mstrWordFile(ByVal vstrFolder As String, ByVal vstrWord As String) As String
        mstrWordFile = vstrFolder & New KB_Utilities.cFavSearchWords().WordFile(vstrWord)
    End Function

    ' As clsTextToXML.mstrCheckSpecialCharecters: "?" dropped, XML characters escaped.
    Private Function mstrEscape(ByVal vstrWord As String) As String
        mstrEscape = Replace(vstrWord, "?", "")
        mstrEscape = Replace(mstrEscape, "&", "&amp;")
        mstrEscape = Replace(mstrEscape, "<", "&lt;")
        mstrEscape = Replace(mstrEscape, ">", "&gt;")
        mstrEscape = Replace(mstrEscape, Chr(34), "&quot;")
        mstrEscape = Replace(mstrEscape, "'", "&apos;")
    End Function

End Module

' One topic found by a search.
Friend Class CSearchResult
    Public Title As String
    Public KB As String
    Public Hits As Integer
    ' The document's path under its bookset folder (or the favourites folder), as indexed.
    Public DocPath As String
    ' The acro link below the bookset; "" when the titles do not list the document.
    Public Link As String
End Class
