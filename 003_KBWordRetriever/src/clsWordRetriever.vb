' Builds a search-word index from a knowledge-base table of contents, a book XML file, or single
' text, HTML, XML, PDF or Word files. mGet_Words derives the output folder and log, then
' mGenerateSearchWords dispatches by type to the TOC, book or file readers. Every path ends in
' mGenerateWords, which extracts raw text, strips markup in mGenerateNonCodeWords, and appends
' each word with its source file to per-letter text files through mConcatinateToFinalString and
' menterSearchWordstoFile. Streams, counters and the parsed-file list live in fields and module
' globals that each run resets. A finished run closes the streams and converts the text lists to
' XML.
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Holds the per-run state its methods share. marrsFileName and marrobjTextsWrite are parallel
''' arrays: each open word file's path sits at the same index as its append stream. marrsFilesParsed
''' lists the file names already indexed. mstrFileName is the file name recorded against each word.
''' mstrOutPutFile is the Search_Words folder, ending in a backslash. mstrFinalWords carries the
''' line being written from mConcatinateToFinalString to menterSearchWordstoFile. mintTypeOfFile
''' selects TOC (0), book (1) or single-file (2, 3) handling throughout.
''' </summary>
Public Class clsWordRetriever

    ''Declare Events
    Public evts As ISearchEvents

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrFileName
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrFileName As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : marrsFileName
    '' Type             : string array
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private marrsFileName() As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrOutPutFile
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrOutPutFile As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mlnoofWords
    '' Type             : long
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mlnoofWords As Integer

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjFileSystem
    '' Type             : Scripting.FileSystemObject
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjfileSystem As Scripting.FileSystemObject

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : marrobjTextsWrite
    '' Type             : TextStream object array
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private marrobjTextsWrite() As Scripting.TextStream

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjErrorStreamWrite
    '' Type             : TextStream object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjErrorStreamWrite As Scripting.TextStream

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrFinalWords
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrFinalWords As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : marrsFilesParsed
    '' Type             : string array
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private marrsFilesParsed() As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrStartBookMark
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrStartBookMark As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrEndBookMark
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrEndBookMark As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintErrorCount
    '' Type             : short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintErrorCount As Short

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintTypeOfFile
    '' Type             : short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintTypeOfFile As Short

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrDynQuery
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrDynQuery As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintMode
    '' Type             : short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintMode As Short

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////

    ''Acrobat Related Variables

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjPDF
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjPDF As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjPDFPage
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjPDFPage As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjPageHilite
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjPageHilite As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjpageSelect
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjpageSelect As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjPDFPageCount
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjPDFPageCount As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mboolOpenResult
    '' Type             : boolean
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mboolOpenResult As Boolean

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mboolCloseResult
    '' Type             : boolean
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mboolCloseResult As Boolean

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintHiliteResult
    '' Type             : short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintHiliteResult As Short

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjRectAry
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjRectAry As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjRect
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjRect As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintPageCount
    '' Type             : short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintPageCount As Short

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjTxtStream
    '' Type             : object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjTxtStream As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////

    ''Class General Variables

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mstrProductpath
    '' Type             : string
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mstrProductpath As String

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mblShowWordList
    '' Type             : boolean
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mblShowWordList As Boolean

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mblShowPDFMessage
    '' Type             : Boolean
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mblShowPDFMessage As Boolean

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : msSearchKeywords
    '' Type             : String
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Const msSearchKeywords As String = "KB_SearchKeywords.xml"

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mintPageNumber
    '' Type             : Short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mintPageNumber As Short
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mobjCallback
    '' Type             : Object
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mobjCallback As Object

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mblnWordPresent
    '' Synopsis         : To verify the word message appeared multiple times
    '' Type             : Boolean
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private mblnWordPresent As Boolean

    ''****************************************************************************************

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''                 C L O S E   F I L E    S T R E A M S                               ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : ClosemarrobjTextsWrite
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Public Sub ClosemarrobjTextsWrite()

        ' Closes every per-letter word stream and forgets its path, the same work
        ' mGenerateSearchWords does at the end of a completed run. A stopped run, or a TOC without
        ' Book entries, skips that block in mGenerateSearchWords, so the streams stay open until
        ' this method is called.
        Dim lCtVariable As Integer
        ''Error Handling 
        Try
            For lCtVariable = 0 To UBound(marrobjTextsWrite)
                marrobjTextsWrite(lCtVariable).Close()
                marrobjTextsWrite(lCtVariable) = Nothing
            Next lCtVariable
            ' The paths go with their streams, so a later run opens its word files again.
            Erase marrsFileName
        Catch exIndex As IndexOutOfRangeException
            ''Subscript out of range error is expected ...
        Catch ex As Exception
            ' Any other failure is shown to the user, and the streams after the failing index are
            ' left open.
            MsgBox("Function:clsWordRetriever::ClosemarrobjTextsWrite" & ex.Message, MsgBoxStyle.Information)
        End Try

    End Sub

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : SearchStop
    '' Type             : boolean
    '' Direction        : Property Set then Get
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Public Property SearchStop() As Boolean
        Set(ByVal Value As Boolean)
            ' The flag is the module-level gbSearchStop, not a field, so setting it stops every
            ' loop here that polls it: the TOC, book and file loops. The DoEvents calls inside
            ' those loops let a form set it while a run is in progress.
            gbSearchStop = Value
        End Set
        Get
            SearchStop = gbSearchStop
        End Get
    End Property

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mGet_Words
    '' Arguments        : 
    ''   Type           Formal arg name       By      Description
    ''   integer        vintMode              Val     Identifies what type of search to perform
    ''                                                vintMode: 0 All the files in this folder
    ''                                                vintMode: 1 All the files in this folder and subfolders
    ''                                                vintMode: 2 Only HTML text in a file or files, keep Heading formatting
    ''                                                vintMode: 3 HTML text in a file or files, using Bookmarks
    ''                                                vintMode: 4 for dynamic help searching inside DataFiles
    ''   integer       vintType               Val     This argument is used when vintMode equals 0 or 1
    ''                                                vintType equals 0 is search a KB_TOC.XML
    ''                                                vintType euquals 1 is search a Book XML
    ''                                                vintType euquals 2 is search file/files
    ''   string        vstrSourceFile         Val
    ''   string        vstrOutPutFile         Val
    ''   string        vstrBMarkStart         Val
    ''   string        vstrBMarkEnd           Val
    '' Return Type      : void
    '' Global Variables : mstrOutPutFile
    '' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub mGet_Words(ByVal vintMode As Short, _
                         Optional ByVal vintType As Short = 0, _
                         Optional ByVal vstrSourceFile As String = Nothing, _
                         Optional ByVal vstrOutPutFile As String = Nothing, _
                         Optional ByVal vstrBMarkStart As String = Nothing, _
                         Optional ByVal vstrBMarkEnd As String = Nothing, _
                         Optional ByVal vobjCallback As Object = Nothing, _
                         Optional ByVal blnShowWord As Boolean = False)

        ''////////////////////////////////////////////////////////////////////////////////////////////
        '' ARGUMENTS:
        ''   Passed in 
        ''       short  vintMode        :  Identifies what type of search to perform
        ''                                 vintMode = 0 All the files in this folder 
        ''                                 vintMode = 1 All the files in this folder and subfolders  
        ''                                 vintMode = 2 Only HTML text in a file or files, keep Heading formatting
        ''                                 vintMode = 3 HTML text in a file or files, using Bookmarks
        ''       short  vintType        :  its used only if the vintMode is either 0 or 1
        ''                                 vintType = 0 search a KB_TOC.XML
        ''                                 vintType = 1 search a Book xml
        ''       string vstrSourceFile  :  What is to search
        ''       string vstrOutPutFile  :  Where to generate the search words
        ''       string vstrBMarkStart  : 
        ''       string vstrBMarkEnd    : 
        ''       object vobjCallback    : for logging
        ''/////////////////////////////////////////////////////////////////////////////////////////////
        Dim strPathArray() As String
        ' Entry point for a run. It resets the shared run state and turns the output argument into
        ' a folder. It then creates <folder>\Search_Words with its log file and hands the source
        ' path to mGenerateSearchWords; the log is closed whether or not that call fails. vintMode
        ' steers form display and the dynamic-help query, while vintType becomes mintTypeOfFile
        ' and decides which reader is used.
        Dim intPath As Short
        Dim i As Integer

        Try
            ' The file system object is created here and used by mbCheckForValidOutPutFile,
            ' mGenerateWords, mstrGenerateHTML and menterSearchWordstoFile, so those methods
            ' assume mGet_Words has run first.
            mobjfileSystem = New Scripting.FileSystemObject
            ' mintMode is 0 for every run until mGenerateSearchWords copies the real mode in its
            ' TOC branch. The book and file branches keep 0, so the dynamic-query test in
            ' mGenerateWordsFromBook can only pass inside a TOC run.
            mintMode = 0
            gFPath = Nothing
            ' A stop requested during an earlier run is cleared so the new run can proceed.
            gbSearchStop = False
            ' Counts and the files indexed are those of this run.
            mintErrorCount = 0
            mlnoofWords = 0
            Erase marrsFilesParsed
            mblShowPDFMessage = False
            ' gNoKBTOCContent starts True and is set False only when a TOC has no Book entries or
            ' cannot be loaded. While it is False, mGenerateSearchWords skips closing the streams
            ' and the XML conversion.
            gNoKBTOCContent = True
            ' Resets the guard that limits the Word-not-installed message in mGenerateWords to
            ' once per run.
            mblnWordPresent = False

            ' mblShowWordList is only ever set to True here and never back to False in this class.
            ' Once a caller asks for the word-list form, later runs on the same instance keep
            ' updating it.
            If blnShowWord Then
                mblShowWordList = blnShowWord
            End If

            ' The callback is late bound. FileProcessed calls its FileIndexed method with each
            ' file name, and a Nothing callback is skipped.
            mobjCallback = vobjCallback

            ' In mode 4 the start-bookmark argument carries an XPath query rather than a bookmark.
            ' It is moved into mstrDynQuery and cleared, so mcheckForSingleFileParsing does not
            ' treat it as a bookmark, and gbDynHelp is raised.
            If vintMode = 4 And vstrBMarkStart <> Nothing Then
                mstrDynQuery = vstrBMarkStart
                vstrBMarkStart = Nothing
                gbDynHelp = True
            End If

            ' The source's folder is rebuilt from "\" segments, so "/" separators become "\" too.
            vstrSourceFile = Replace(vstrSourceFile, "/", "\")
            vstrOutPutFile = Replace(vstrOutPutFile, "/", "\")

            ' Example: "C:/Docs/Out/File.xml" becomes "C:\Docs\Out\File.xml" and splits to "C:",
            ' "Docs", "Out", "File.xml". That builds "C:\Docs\Out\", which makes the output folder
            ' "C:\Docs\Out\Search_Words\". A rooted path without a drive ("/srv/kb") is built the
            ' same way from its empty first segment.
            strPathArray = Split(vstrOutPutFile, "\")

            ' InStr returns a position, but Or with the Boolean still gives a non-zero, hence
            ' True, result whenever either test holds. Drive paths, rooted paths and relative
            ' paths take the first branch. Only a path starting with two backslashes and no colon
            ' is treated as UNC, where segments 0 and 1 are empty and segment 2 is the server.
            ' Example: "\\srv\share\out" becomes "\\srv\share\out\".
            If InStr(vstrOutPutFile, ":") Or Left(vstrOutPutFile, 2) <> "\\" Then
                vstrOutPutFile = strPathArray(0) & "\"
                intPath = 1
            Else
                vstrOutPutFile = "\\" & strPathArray(2) & "\"
                intPath = 3
            End If

            ' Every segment except the last is appended with a trailing backslash, starting after
            ' the drive or server part.
            For i = intPath To UBound(strPathArray) - 1
                vstrOutPutFile = vstrOutPutFile & strPathArray(i) & "\"
            Next i

            ' The last segment is kept as a folder only when it has no dot and is not empty. A
            ' name with a dot is taken as a file and dropped, and a path ending in a backslash
            ' leaves an empty last segment that adds nothing. Example: "C:\Docs\Out" keeps "Out",
            ' while "C:\Docs\list.txt" gives "C:\Docs\".
            If InStr(strPathArray(UBound(strPathArray)), ".") = 0 And strPathArray(UBound(strPathArray)) <> Nothing Then
                vstrOutPutFile = vstrOutPutFile & strPathArray(UBound(strPathArray)) & "\"
            End If

            ' mstrProductpath is the output folder before Search_Words is added, and
            ' AddKeywordsToArray looks for KB_SearchKeywords.xml there. An empty result leaves the
            ' value from an earlier run in place.
            If vstrOutPutFile <> Nothing Then
                mstrProductpath = vstrOutPutFile
            End If
            vstrOutPutFile = vstrOutPutFile & "Search_Words"

            ' The folder path is passed without a trailing backslash so that mbCreateFilePath
            ' creates every segment, including Search_Words. The backslash is added afterwards for
            ' the file names built from mstrOutPutFile.
            Call mbCreateFilePath(vstrOutPutFile)
            vstrOutPutFile = vstrOutPutFile & "\"
            mstrOutPutFile = vstrOutPutFile

            ' These three fields carry the run's type and bookmarks to mcheckForSingleFileParsing
            ' and mstrGenerateBookMarkContent.
            mintTypeOfFile = vintType
            mstrStartBookMark = vstrBMarkStart
            mstrEndBookMark = vstrBMarkEnd

            ' The form is shown only for modes other than 0, 2 and 4, which among the documented
            ' values means 1 and 3. In the other modes its labels are still reset below whenever
            ' mblShowWordList is set.
            If vintMode <> 0 And vintMode <> 2 And vintMode <> 4 Then
                If mblShowWordList Then
                    wordlistfrm.DefInstance.Show()
                End If
            End If

            If mblShowWordList Then
                wordlistfrm.DefInstance.lblStartUpErrors.Text = Nothing
                wordlistfrm.DefInstance.lblWordListCount.Text = Nothing
                wordlistfrm.DefInstance.lblSWStartUp.Text = LoadResString(104)
                wordlistfrm.DefInstance.fraXMLConvStatus.Visible = False
                wordlistfrm.DefInstance.fraWordListStatus.Visible = True
                wordlistfrm.DefInstance.fraWordListGeneral.Visible = False
            End If
            Try
                ' The log is created in the Search_Words folder with overwrite and Unicode set, so
                ' each run replaces the previous log. Every reader writes its failure blocks to
                ' this stream and assumes it is open. Errors raised out of mGenerateSearchWords
                ' land in the Catch below too, where a message appears only if the log was never
                ' created.
                mobjErrorStreamWrite = mobjfileSystem.CreateTextFile(mstrOutPutFile & "SearchWords_Log.txt", True, True)
                Call mGenerateSearchWords(vstrSourceFile, vstrOutPutFile, vintMode)
            Catch ex As Exception
                ' A log that cannot be created stops the run before any word is written.
                If mobjErrorStreamWrite Is Nothing Then MsgBox(LoadResString(118), MsgBoxStyle.Critical)
            End Try

            ' The log is closed and released after success and failure alike, so the next run
            ' starts with no stream and the Nothing test above stays meaningful.
            mobjErrorStreamWrite?.Close()
            mobjErrorStreamWrite = Nothing
        Catch objException As Exception
            MsgBox(objException.Message & vbCr & "Function:clsWordRetriever::mGet_Words", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    '' Name             : mbcheckForValidInput
    '' Type             : boolean
    '' Arguments        : 
    ''   Type           Formal arg name       By      Description
    ''   integer        vintMode              Val     
    ''   integer        vintType              Val     
    ''   string         vstrSourceFile        Val     
    ''   string         vstrOutPutFile        Val     
    ''/////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Function mbcheckForValidInput(ByVal vintMode As Short, Optional ByVal vintType As Short = 0, Optional ByVal vstrSourceFile As String = Nothing, Optional ByVal vstrOutPutFile As String = Nothing) As Boolean
        ''Error Handling 
        Dim vstrTempSourcename As String

        ' Validates the arguments of a run and returns True only after every check passes and
        ' mbCheckForValidOutPutFile succeeds. Each failed check shows its resource message and
        ' exits, leaving the default False. Errors jump to L1 and return False silently, except
        ' during the file existence test, which routes to L0 and its message. A True result also
        ' leaves mobjErrorStreamWrite open on the log in the output folder.
        On Error GoTo L1

        ''Validate Mode (0 through 4)
        If (vintMode < 0 Or vintMode > 4) Then

            MsgBox(LoadResString(105), MsgBoxStyle.Critical)
            Exit Function

        ElseIf (vintType < 0 Or vintType > 3) Then

            ''Validate vintType (0 through 3)
            MsgBox(LoadResString(106), MsgBoxStyle.Critical)
            Exit Function

        End If

        ' Modes 0 and 1 are the folder searches. Only they check that source and output differ,
        ' that neither names the log file, that both are given, and that the source exists. The
        ' name tests here and below use InStr without a compare argument, so their case handling
        ' follows the project's Option Compare setting against names written in upper case.
        If (vintMode = 0) Or (vintMode = 1) Then

            ''If search is SEARCH Type (KB_TOC or XML TYpe) 
            '' Check whether Both SearchFiles and OutputPath are same
            If ((Trim(vstrSourceFile) <> Nothing) And (Trim(vstrSourceFile) = Trim(vstrOutPutFile))) Then
                MsgBox(LoadResString(107), MsgBoxStyle.Critical)
                Exit Function

            ElseIf InStr(vstrSourceFile, "SEARCHWORDS_LOG.TXT") <> 0 Or InStr(vstrOutPutFile, "SEARCHWORDS_LOG.TXT") <> 0 Then
                MsgBox(LoadResString(108), MsgBoxStyle.Critical)
                Exit Function

            ElseIf vstrSourceFile = Nothing Or vstrOutPutFile = Nothing Then
                MsgBox(LoadResString(109), MsgBoxStyle.Critical)
                Exit Function

            ElseIf (vintMode = 0) And InStr(vstrSourceFile, "SEARCHWORDS_LOG.TXT") = 0 And InStr(vstrOutPutFile, "SEARCHWORDS_LOG.TXT") <> 0 Then
                MsgBox(LoadResString(110), MsgBoxStyle.Critical)
                Exit Function
            End If
            '' Search for file existence before actual processing...

            On Error GoTo L0
            ' File.Exists returns False for a folder, so a mode 0 or 1 source must name a file.
            If File.Exists(vstrSourceFile) = False Then
                MsgBox(LoadResString(111), MsgBoxStyle.Critical)
                Exit Function
            End If

            ' The type is stored here only for modes 0 and 1; mGet_Words stores it for every run.
            mintTypeOfFile = vintType

        End If

        ''Check Correct Source File name as per VintType flag
        Select Case vintType
            ' Each type needs a matching source name: type 0 a path containing KB_TOC.XML, type 1
            ' both BOOK_ and .XML, and types 2 and 3 a .HTM, .HTML or .XML name. Example:
            ' "C:\KB\BOOK_INTRO.XML" passes for type 1 but fails for type 0.
            Case 0
                If InStr(vstrSourceFile, "KB_TOC.XML") = 0 Then
                    MsgBox(LoadResString(112), MsgBoxStyle.Critical)
                    Exit Function
                End If
            Case 1
                If InStr(vstrSourceFile, "BOOK_") = 0 Or InStr(vstrSourceFile, ".XML") = 0 Then
                    MsgBox(LoadResString(113), MsgBoxStyle.Critical)
                    Exit Function
                End If
            ' A name containing .HTML also contains .HTM, so it already passes the first test.
            Case 2, 3
                If InStr(vstrSourceFile, ".HTM") = 0 And InStr(vstrSourceFile, ".HTML") = 0 And InStr(vstrSourceFile, ".XML") = 0 Then
                    MsgBox(LoadResString(114), MsgBoxStyle.Critical)
                    Exit Function
                End If

        End Select

        '' in all cases OutputPath must be directory
        On Error GoTo L1
        ' The output must resolve to a folder on an existing drive; mbCheckForValidOutPutFile also
        ' opens the log there.
        If mbCheckForValidOutPutFile(vstrOutPutFile) = True Then
            mbcheckForValidInput = True
        Else
            mbcheckForValidInput = False
            Exit Function
        End If

        Exit Function

' Reached only from the file existence test, the one step run under On Error GoTo L0.
L0:
        MsgBox(LoadResString(115), MsgBoxStyle.Critical)

        Exit Function

L1:
        mbcheckForValidInput = False
        Exit Function
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''                 F U N C T I O N    mbCheckForValidOutPutFile                       ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' Checks whether Given Output file is valid or not
    '' ARGUMENTS:
    ''   Passed in 
    ''   string  vstrOutPutFile     :  the Output File to Check
    '' 

    Private Function mbCheckForValidOutPutFile(ByVal vstrOutPutFile As String) As Boolean

        ' Checks the drive of the output path and turns the path into a folder path, creating that
        ' folder when the path names a file. It then opens SearchWords_Log.txt there. It returns
        ' True only when the log was created. A missing drive or an uncreatable folder shows a
        ' message and returns False; unexpected errors before the log step return False without a
        ' message. It relies on mobjfileSystem, which mGet_Words sets.
        Dim strPath() As String
        Dim i As Integer
        Dim strPrevPath As String

        ''Error Handling 
        On Error GoTo L1

        vstrOutPutFile = Replace(vstrOutPutFile, "/", "\")
        ' Segment 0 is what DriveExists checks, e.g. "C:" for "C:\Out\list.txt".
        strPath = Split(vstrOutPutFile, "\")

        ''Check for the Drive name Valid or not
        If mobjfileSystem.DriveExists(strPath(0)) = False Then
            MsgBox(LoadResString(116), MsgBoxStyle.Critical)
            Exit Function
        End If

        ' A non-blank last segment gets a backslash so the log lands inside it. For a file name
        ' this value is rebuilt below. Example: "C:\Out" becomes "C:\Out\".
        If Trim(strPath(UBound(strPath))) <> Nothing Then
            ''Seperate Path from the Output Folder name
            vstrOutPutFile = vstrOutPutFile & "\"
        End If

        ''Check whether Given OutPutFile has filename or not(e.g. Test.txt) 
        If InStr(strPath(UBound(strPath)), ".") <> 0 Then

            ' For a path whose last segment has a dot, the folder is rebuilt from segment 0 and
            ' the middle segments, skipping empty ones and any that contain a dot. Example:
            ' "C:\Out\v1.2\list.txt" becomes "C:\Out\", because "v1.2" is dropped too.
            vstrOutPutFile = strPath(0) & "\"
            For i = 1 To UBound(strPath) - 1
                If strPath(i) <> Nothing And InStr(strPath(i), ".") = 0 Then
                    vstrOutPutFile = vstrOutPutFile & strPath(i) & "\"
                End If
            Next i
            ' mbCreateFilePath returns False only when it hits an error, so True means every
            ' folder on the path now exists.
            If mbCreateFilePath(vstrOutPutFile) = False Then
                MsgBox(LoadResString(117), MsgBoxStyle.Critical)
                Exit Function
            End If
        End If

        On Error GoTo L0
        ' Overwrite and Unicode are set, matching how mGet_Words creates the same log.
        mobjErrorStreamWrite = mobjfileSystem.CreateTextFile(vstrOutPutFile & "SearchWords_Log.txt", True, True)

        mbCheckForValidOutPutFile = True

        Exit Function

L0:
        MsgBox(LoadResString(118), MsgBoxStyle.Critical)
        mbCheckForValidOutPutFile = False
        Exit Function

L1:
        mbCheckForValidOutPutFile = False
        Exit Function

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateSearchWords                                           ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourceFile  :  the file or folder to search
    ''      string  vstrOutPutFile  :  where to generate the search words
    ''      short   vintMode        :  what type of search to perform
    '' 
    Private Sub mGenerateSearchWords(ByVal vstrSourceFile As String, ByVal vstrOutPutFile As String, ByVal vintMode As Short)

        ' Drives one run once the output folder exists. It starts a SAX writer in module globals
        ' with FileTitlesLink as the root and dispatches on mintTypeOfFile to the TOC, book or
        ' file reader. When the run was neither stopped nor emptied by a TOC without books, it
        ' closes the word streams, converts the text lists to XML with clsTextToXML, updates the
        ' form and writes the SAX output to the KB_Titles.xml stream opened in the TOC branch.
        Dim objSearvhWordsFSO As Scripting.FileSystemObject
        Dim mlCounter As Integer
        Dim objXMLWriter As MSXML2.MXXMLWriter40
        Dim atrs As MSXML2.SAXAttributes40

        On Error GoTo L0

        Dim Count As Integer
        Dim objWordToXML As clsTextToXML
        objSearvhWordsFSO = New Scripting.FileSystemObject

        ' The writer and its content handler are module-level globals, shared with anything that
        ' writes through gobjContentHandler during the run. This method itself writes only the
        ' comments and the root element.
        global_variables.gobjXMLWriter = New MSXML2.MXXMLWriter40
        atrs = New MSXML2.SAXAttributes40
        global_variables.gobjContentHandler = DirectCast(global_variables.gobjXMLWriter, MSXML2.IVBSAXContentHandler)
        ' The writer leaves out its own XML declaration because the TOC branch writes a UTF-16
        ' declaration line into KB_Titles.xml before the output is appended.
        global_variables.gobjXMLWriter.omitXMLDeclaration = True
        global_variables.gobjXMLWriter.indent = True

        ' The comments are sent before startDocument, so they precede the root element in the
        ' output.
        Call maddComment(gobjContentHandler)

        ''Start the Document
        global_variables.gobjContentHandler.startDocument()
        ' FileTitlesLink stays open while the readers run and is closed in the finishing block
        ' below.
        global_variables.gobjContentHandler.startElement("", "", "FileTitlesLink", atrs)

        ''variable to pass actual file path
        ReDim global_variables.gArrFullLink(1)

        ' gstrKBServer points at the Docs folder under the server location. mstrGenerateFileName
        ' reads KB_Delimiter.xml from it for every word written.
        gstrKBServer = System.IO.Path.Combine(GetServrLocation(), "Docs")

        ' An empty source or output path skips all reading, and the finishing block does not run.
        If vstrSourceFile <> Nothing And vstrOutPutFile <> Nothing Then

            Select Case mintTypeOfFile
                Case 0
                    ''Search from KBTOC.XML
                    mintMode = vintMode

                    ' A stop requested before this point skips creating the titles file. The TOC
                    ' is still handed to mGenerateWordsFromToc, whose book loop then returns at
                    ' once.
                    If gbSearchStop = False Then
                        ''first delete the earlier title built KB_Titles.xml
                        Err.Clear()
                        global_variables.gstrKBTitlesPath = vstrOutPutFile & "KB_Titles.xml"
                        ' KB_Titles.xml is recreated in the Search_Words folder with overwrite and
                        ' Unicode set, matching the utf-16 declaration written next. The path is
                        ' also kept in gstrKBTitlesPath.
                        global_variables.gobjTextStream = objSearvhWordsFSO.CreateTextFile(vstrOutPutFile & "KB_Titles.xml", True, True)
                        ''to avoid In SaveAs dlg My Docuemnts No has write Error.
                        If Err.Number = 0 Then
                            On Error GoTo L0
                            global_variables.gobjTextStream.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-16" & Chr(34) & "?>")
                        Else
                            ''Proceed If there is no Titles file write
                            Exit Sub
                        End If
                    End If
                    Call mGenerateWordsFromToc(vstrSourceFile)
                ' A lone book is read with mintMode left at 0, so no dynamic query applies to it.
                Case 1
                    ''Search from BOOK_XX.XML
                    Call mGenerateWordsFromBook(vstrSourceFile)
                ' Types 2 and 3 take one file, and only the name after the last backslash is
                ' stored, e.g. "C:\Docs\page.htm" gives "page.htm".
                Case 2, 3
                    ''Search from user defined file or files
                    ' mConcatinateToFinalString writes the file name kept in mstrFileName.
                    mstrFileName = Mid(vstrSourceFile, InStrRev(vstrSourceFile, "\") + 1)
                    Call mGenerateWords(vstrSourceFile)
            End Select

            ' The finishing block runs only if the run was not stopped and the TOC, when there was
            ' one, had Book entries. Otherwise the word streams stay open and no XML conversion
            ' happens.
            If gbSearchStop = False And gNoKBTOCContent = True Then

                If mlnoofWords < 0 Then
                    mlnoofWords = 0
                End If

                ' From here to the end of the method errors are skipped rather than sent to L0. A
                ' failure in the conversion, the form updates or the titles write therefore does
                ' not stop the remaining steps.
                On Error Resume Next

                ' The word files are closed before mConvTextToXML is given the folder that holds
                ' them.
                For mlCounter = 0 To UBound(marrobjTextsWrite)
                    marrobjTextsWrite(mlCounter).Close()
                    marrobjTextsWrite(mlCounter) = Nothing
                Next mlCounter
                ' The paths go with their streams, so a later run opens its word files again.
                Erase marrsFileName

                If mblShowWordList Then
                    wordlistfrm.DefInstance.Refresh()
                    wordlistfrm.DefInstance.fraWordListStatus.Visible = False
                    wordlistfrm.DefInstance.fraXMLConvStatus.Visible = True
                End If
                If gbSearchStop = False Then
                    objWordToXML = New clsTextToXML
                    ' mConvTextToXML receives the Search_Words folder with its trailing backslash,
                    ' the same folder the word files were written to.
                    objWordToXML.mConvTextToXML(vstrOutPutFile)
                End If
                If mblShowWordList Then
                    wordlistfrm.DefInstance.Refresh()
                    ' mlnoofWords counts the lines written by menterSearchWordstoFile, so a word
                    ' found in two files counts twice.
                    wordlistfrm.DefInstance.lblWordListCount.Text = LoadResString(119) & CStr(mlnoofWords)
                    wordlistfrm.DefInstance.fraWordListGeneral.Visible = True
                    wordlistfrm.DefInstance.fraWordListStatus.Visible = False
                    wordlistfrm.DefInstance.fraXMLConvStatus.Visible = False
                    wordlistfrm.DefInstance.lblSWStartUp.Text = LoadResString(120)
                End If

                ' The error count rises by one per logged failure block. The message box appears
                ' only in modes 0 and 2, while the form label is set whenever the form is in use.
                If mintErrorCount >= 1 Then

                    If mblShowWordList Then
                        wordlistfrm.DefInstance.lblStartUpErrors.Text = LoadResString(121)
                    End If

                    If vintMode = 0 Or vintMode = 2 Then
                        MsgBox(LoadResString(121), MsgBoxStyle.Critical)
                    End If
                End If

                If mblShowWordList Then
                    wordlistfrm.DefInstance.Cursor = System.Windows.Forms.Cursors.Default
                    wordlistfrm.DefInstance.cmdClose.Enabled = True
                End If

                ' The root is closed here, and the whole SAX output, comments included, follows
                ' the declaration line. This happens only on this path, so a stopped run leaves
                ' KB_Titles.xml holding just the declaration.
                global_variables.gobjContentHandler.endElement("", "", "FileTitlesLink")
                global_variables.gobjTextStream.Write(global_variables.gobjXMLWriter.output)

            End If
        End If
        objSearvhWordsFSO = Nothing
        ' The titles stream opened in the TOC branch is closed here on the normal exit.
        global_variables.gobjTextStream.Close()

        Exit Sub

' L0 closes the titles stream and reports the error. The word streams are left open for
' ClosemarrobjTextsWrite.
L0:
        global_variables.gobjTextStream.Close()
        objSearvhWordsFSO = Nothing
        MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mGenerateSearchWords", MsgBoxStyle.Critical)

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateWordsFromToc                                          ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourcePath  :  the file or folder to search
    '' 
    Private Sub mGenerateWordsFromToc(ByVal vstrSourcePath As String)

        ' Loads a KB_TOC file, records the project name from KB_Master/KB/KB_Platform into
        ' gstrProjectName, and passes every Book element, with the TOC's folder, to
        ' mParseTocContent. A TOC with no Book elements, or one that fails to load, is logged and
        ' counted in mintErrorCount. It also clears gNoKBTOCContent, which makes
        ' mGenerateSearchWords skip its finishing block.
        Dim arrstrFiles() As String
        Dim i As Integer
        Dim objNodeList As Xml.XmlNodeList
        Dim mobjXMLNode As Xml.XmlNode
        Dim objXMLDOM As Xml.XmlDocument
        Dim strPath As String
        Dim objPlatformNode As Xml.XmlNode

        Try
            objXMLDOM = New Xml.XmlDocument
            Dim strName As String
            Dim strPrjtName As String
            Dim strFilePath As String

            Try
                ''load doc with require sub nodes
                objXMLDOM.Load(vstrSourcePath)

                ' The folder is rebuilt from every segment but the last, with a trailing
                ' backslash. Example: "C:\KB\KB_TOC.XML" gives "C:\KB\", to which mParseTocContent
                ' adds each Book_Folder.
                arrstrFiles = Split(vstrSourcePath, "\")

                For i = 0 To UBound(arrstrFiles) - 1
                    strPath = strPath & arrstrFiles(i) & "\"
                Next i

                ''get the project name
                objPlatformNode = objXMLDOM.SelectSingleNode("KB_Master/KB/KB_Platform")

                If Not (objPlatformNode Is Nothing) Then
                    global_variables.gstrProjectName = objPlatformNode.InnerText
                End If

                'get the list nodes
                objNodeList = objXMLDOM.GetElementsByTagName("Book")
                ' GetElementsByTagName finds Book elements at any depth, not only directly under
                ' the root.
                If objNodeList.Count <> 0 Then
                    Call mParseTocContent(objNodeList, strPath)
                Else
                    gNoKBTOCContent = False
                    ' The log block names the file and gives resource 123 inside the same
                    ' four-line frame every reader uses.
                    mobjErrorStreamWrite.WriteBlankLines(2)
                    mobjErrorStreamWrite.WriteLine("#################################")
                    mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILE) & vstrSourcePath)
                    mobjErrorStreamWrite.WriteLine(LoadResString(123))
                    mobjErrorStreamWrite.WriteLine("#################################")
                    mintErrorCount = mintErrorCount + 1
                    Exit Sub
                End If
            Catch
                ' Exceptions from mParseTocContent are caught inside it first, so this branch
                ' covers a TOC that cannot be loaded or queried.
                gNoKBTOCContent = False
                mobjErrorStreamWrite.WriteBlankLines(2)
                mobjErrorStreamWrite.WriteLine("#################################")
                mobjErrorStreamWrite.WriteLine(LoadResString(123) & vstrSourcePath)
                mobjErrorStreamWrite.WriteLine(LoadResString(124))
                mobjErrorStreamWrite.WriteLine("#################################")
                mintErrorCount = mintErrorCount + 1

            End Try
        Catch
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mGenerateWordsFromToc", MsgBoxStyle.Critical)

        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mParseTocContent                                                   ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourcePath  :  the file or folder to search
    '' 
    Private Sub mParseTocContent(ByVal vobjElemList As Xml.XmlNodeList, ByVal vstrTocPath As String)
        ' Walks the Book elements of a TOC. For each Book_File child it builds the full path from
        ' the TOC folder, Book_Folder and the file name. An XML book file goes to
        ' mGenerateWordsFromBook and is then fed to the SAX reader. A plain file is indexed
        ' directly, described by a temporary one-heading book file, and given its book's keywords.
        ' The gstrBook globals are set before each file so the words and temporary files name the
        ' right book.
        Dim i As Integer
        Dim strFileName As String
        Dim mobjXMLNode As Xml.XmlNode
        Dim strBookFolder As String
        Dim strBookName As String
        Dim objFileSystem As New Scripting.FileSystemObject
        Dim strFullpath As String
        Dim contentbook As ContentBookImpl
        Dim xmlRdr As MSXML2.SAXXMLReader40
        Dim xtemp As Xml.XmlNodeList
        Dim Xmldoc As Xml.XmlDocument
        Dim XNode As Xml.XmlNode
        Dim strTempXmlName As String

        Try
            contentbook = New ContentBookImpl
            xmlRdr = New MSXML2.SAXXMLReader40
            ' The SAX reader sends every parsed book or temporary file to one ContentBookImpl
            ' handler created for the whole TOC.
            xmlRdr.contentHandler = DirectCast(contentbook, MSXML2.IVBSAXContentHandler)

            If mblShowWordList Then
                ' The progress bar counts Book elements. Its value is set to the index of the
                ' current book after each plain file.
                wordlistfrm.DefInstance.pbWordListStatus.Max = vobjElemList.Count
                wordlistfrm.DefInstance.lblMainFile.Text = LoadResString(125)
                wordlistfrm.DefInstance.lblFile.Text = LoadResString(126)
                wordlistfrm.DefInstance.lblSubFile.Text = LoadResString(127)
            End If
            ' This loop checks the stop flag once per book; mParseBookContent checks it again per
            ' file inside XML books.
            For i = 0 To vobjElemList.Count - 1
                If gbSearchStop = True Then
                    Exit Sub
                End If

                ''go through the child for each book and the dedired filename
                For Each objXMLNode As Xml.XmlNode In vobjElemList(i).ChildNodes
                    ''select book folder
                    If objXMLNode.Name = "Book_Folder" Then

                        ' Book_Folder and Book_Name are read in a first pass so they are known for
                        ' every Book_File, wherever it sits among the children. The variables are
                        ' not reset per book, so a Book without one of them keeps the value from
                        ' the previous book.
                        strBookFolder = objXMLNode.InnerText

                    ElseIf objXMLNode.Name = "Book_Name" Then
                        '' select book name
                        strBookName = objXMLNode.InnerText

                    End If

                Next

                ' The second pass handles children in document order, so a Book_Acro applies to
                ' the Book_File entries after it. One placed after Book_File leaves
                ' gArrFullLink(1) with the previous book's value for that file.
                For Each objXMLNode As Xml.XmlNode In vobjElemList(i).ChildNodes

                    If objXMLNode.Name = "Book_Acro" Then
                        gArrFullLink(1) = objXMLNode.InnerText

                    End If

                    If objXMLNode.Name = "Book_File" Then

                        If mblShowWordList Then
                            wordlistfrm.DefInstance.Refresh()
                        End If
                        gstrBookFile = objXMLNode.InnerText
                        ''construct the full path for each book
                        strFullpath = vstrTocPath & strBookFolder & "\" & objXMLNode.InnerText
                        ' Example: TOC folder "C:\KB\", Book_Folder "Intro" and Book_File
                        ' "intro.htm" give "C:\KB\Intro\intro.htm". gstrBookFolder "Intro" later
                        ' appears in every word line as "File:Intro\intro.htm".
                        gstrBookFolder = strBookFolder
                        ' The book name is escaped for XML because it is written into the
                        ' temporary book file and matched in the XPath of AddKeywordsToArray.
                        gstrBookName = mstrCheckSpecialCharecters(strBookName)
                        If mblShowWordList Then
                            ' Shows the books still to come: with 5 Book elements, the first (i =
                            ' 0) shows 4.
                            wordlistfrm.DefInstance.lblMainFileCount.Text = CStr(vobjElemList.Count - 1 - (i))
                            wordlistfrm.DefInstance.lblSubFileName.Text = objXMLNode.InnerText
                        End If

                        ' DoEvents keeps the form responsive and lets it set the stop flag, which
                        ' the loops read again.
                        System.Windows.Forms.Application.DoEvents()

                        ' The test is on the upper-cased full path containing .XML anywhere, so a
                        ' folder name containing .xml also sends a file down the book branch. The
                        ' file is read as a book definition first, and the SAX reader then parses
                        ' it only if it exists.
                        If InStr(UCase(strFullpath), ".XML") <> 0 Then
                            ''when the book file is withthe format of .xml

                            Call mGenerateWordsFromBook(strFullpath)

                            ''replace the heading file with the link file
                            If objFileSystem.FileExists(strFullpath) = True Then
                                xmlRdr.parseURL(strFullpath)
                            End If

                        Else

                            ' Plain files are accepted by a case-insensitive test of their last
                            ' four or five characters. Any other extension shows resource message
                            ' 102, and the file is skipped.
                            If StrComp(Right(objXMLNode.InnerText, 4), ".txt", CompareMethod.Text) = 0 _
                            Or StrComp(Right(objXMLNode.InnerText, 4), ".htm", CompareMethod.Text) = 0 _
                            Or StrComp(Right(objXMLNode.InnerText, 5), ".html", CompareMethod.Text) = 0 _
                            Or StrComp(Right(objXMLNode.InnerText, 4), ".pdf", CompareMethod.Text) = 0 _
                            Or StrComp(Right(objXMLNode.InnerText, 4), ".doc", CompareMethod.Text) = 0 _
                            Or StrComp(Right(objXMLNode.InnerText, 4), ".xml", CompareMethod.Text) = 0 Then


                                ' The callback and the status event receive the bare file name
                                ' before indexing starts.
                                Call FileProcessed(objXMLNode.InnerText)

                                mstrFileName = objXMLNode.InnerText
                                Call mGenerateWords(strFullpath)
                                ' The temporary book file sits in the book's folder and is named
                                ' from the folder, e.g. "C:\KB\Intro\Book_Intro_Temporary.xml".
                                ' createtemporaryXmlFile fills it with one heading for this file,
                                ' using gArrFullLink(1) as the acronym.
                                strTempXmlName = vstrTocPath & strBookFolder & "\Book_" & strBookFolder & "_Temporary.xml"
                                ''create the temporary file
                                '' book name,file path,folder incase of KB
                                Call createtemporaryXmlFile(strTempXmlName, gArrFullLink(1))
                                ' Parsing the temporary file passes this single-file book through
                                ' the same ContentBookImpl handler as the XML books.
                                xmlRdr.parseURL(strTempXmlName)
                                ' Cleared for each book: a local keeps its value between loop
                                ' passes, so the next book would get the keywords of this one.
                                Dim arrsWords() As String = Nothing
                                ' AddKeywordsToArray looks the book up by gstrBookName in
                                ' KB_SearchKeywords.xml. Its keywords are then written as word
                                ' lines under the same file name as the file's own words.
                                Call AddKeywordsToArray(arrsWords)
                                ''code for KB
                                Call mConcatinateToFinalString(arrsWords, objXMLNode.InnerText)
                                ' DeleteFile with False raises on a read-only file, and that error
                                ' ends the whole TOC loop through the Catch below.
                                objFileSystem.DeleteFile(strTempXmlName, False)
                                ' gFPath, set from the file type by createtemporaryXmlFile, is
                                ' cleared so the next file starts without a type.
                                gFPath = Nothing
                            Else
                                MsgBox(LoadResString(102), MsgBoxStyle.Information)
                            End If
                            If mblShowWordList Then
                                wordlistfrm.DefInstance.pbWordListStatus.Value = i
                            End If
                        End If


                    End If

                Next

            Next
        Catch
            ' Any exception ends the loop over the remaining books. The message is shown, but
            ' nothing is logged or counted.
            contentbook = Nothing
            xmlRdr = Nothing
            MsgBox("Function:clsWordRetriever::mParseTOCContent" & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateXMLTag                                              ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourcePath  :  the file or folder to search
    '' 
    Private Sub mGenerateXMLTag(ByRef robjXMLContent As MSXML2.IVBSAXContentHandler, ByRef robjAtrs As MSXML2.SAXAttributes40, ByVal vstrTagName As String, ByVal vstrTagContent As String)

        ' Writes one element with optional text through a SAX content handler. It then clears the
        ' attribute collection so that attributes prepared for this element are not carried to the
        ' next. Empty content produces an empty element.
        Try
            robjXMLContent.startElement("", "", vstrTagName, robjAtrs)
            If vstrTagContent <> "" Then
                robjXMLContent.characters(vstrTagContent)
            End If
            robjXMLContent.endElement("", "", vstrTagName)
            robjAtrs.clear()
        Catch
            MsgBox("Function:clsTextToXML::mGenerateXMLTag" & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateWordsFromBook                                         ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourcePath  :  the file or folder to search
    '' 
    Private Sub mGenerateWordsFromBook(ByVal vstrBookPath As String)

        ' Indexes one book definition file. It reads the Book_Master/Book children, indexes the
        ' book's own Book_File, and writes and parses a temporary single-heading book file. It
        ' then picks the HFile entries, either all of them or those under the node chosen by the
        ' dynamic query, and hands them to mParseBookContent. A missing or malformed book file is
        ' logged and counted in mintErrorCount rather than stopping the run.
        Dim arrstrFiles() As String
        Dim i As Integer
        Dim mobjXMLSubNode As Xml.XmlNode
        Dim mobjXMLNode As Xml.XmlNode
        Dim strBookName As String
        Dim strFilePath As String
        Dim mobjXMLNodeList As Xml.XmlNodeList
        Dim contentbook As ContentBookImpl
        Dim xmlRdr As MSXML2.SAXXMLReader40
        Dim strPath As String
        Dim strDynQueryArray() As String
        Dim mobjDynXMLNode As Xml.XmlNode      ''For dynamic help
        Dim strBookFolder As String
        '' Get the Book Name
        Dim strBookAcro As String
        Dim strBookKey As String
        Dim strBookFile As String
        Dim strBookPath As String
        Dim strTempXmlName As String
        Dim strFolder As String

        Try
            contentbook = New ContentBookImpl
            xmlRdr = New MSXML2.SAXXMLReader40
            xmlRdr.contentHandler = DirectCast(contentbook, MSXML2.IVBSAXContentHandler)


            Dim strTempName As String
            Dim strPrjtName As String
            Dim strFilePath1 As String
            Dim objXMLDOM As Xml.XmlDocument
            objXMLDOM = New Xml.XmlDocument
            ' A missing book file is logged with the not-found resource message, in the same
            ' layout mGenerateWords uses.
            If (System.IO.File.Exists(vstrBookPath)) Then
                Try
                    objXMLDOM.Load(vstrBookPath)

                    ' Example: "C:\KB\Intro\BOOK_INTRO.XML" gives the folder "C:\KB\Intro\",
                    ' against which Book_File and every HFile name are resolved.
                    arrstrFiles = Split(vstrBookPath, "\")

                    For i = 0 To UBound(arrstrFiles) - 1
                        strPath = strPath & arrstrFiles(i) & "\"
                    Next i

                    'get the list of file name nodes
                    mobjXMLSubNode = objXMLDOM.SelectSingleNode("Book_Master/Book")
                    ' For Each over an XmlNode enumerates its child nodes, and a repeated child
                    ' keeps the last value. If Book_Master/Book is missing, the Nothing node
                    ' raises here, and the book is logged through the Catch below.
                    For Each mobjXMLNode In mobjXMLSubNode

                        strTempName = mobjXMLNode.Name


                        If strTempName = "Book_Name" Then
                            strBookName = mobjXMLNode.InnerText
                        ElseIf strTempName = "Book_Acro" Then
                            strBookAcro = mobjXMLNode.InnerText
                        ElseIf strTempName = "Book_Key" Then
                            strBookKey = mobjXMLNode.InnerText
                        ElseIf strTempName = "Book_Path" Then
                            strBookPath = mobjXMLNode.InnerText
                        ElseIf strTempName = "Book_File" Then
                            strBookFile = mobjXMLNode.InnerText
                        End If
                    Next

                    ' mstrFileName becomes the book's own file. That is the name recorded with its
                    ' words and written as HFile into the temporary book file.
                    mstrFileName = strBookFile
                    strFilePath1 = strPath & strBookFile
                    ''retrieve the word form the book
                    Call FileProcessed(strBookFile)
                    ' A TOC run has set the folder from Book_Folder; a lone book takes it from Book_Path.
                    If mintTypeOfFile = 1 Then gstrBookFolder = Split(strBookPath, "\")(1)
                    Call mGenerateWords(strFilePath1)
                    ''''KB Specific
                    ''  create a temporay file.
                    Dim strPathData() As String
                    strPathData = Split(strBookPath, "\")
                    ' Book_Path must hold at least two segments separated by "\". Example:
                    ' "PROJ\Intro" gives the folder "Intro". With no backslash, the index error is
                    ' caught below and logged; in a TOC run, after the words of the book file have
                    ' already been written.
                    strFolder = strPathData(1)
                    global_variables.gstrBookName = strBookName
                    ''where 2 parameters are Book Name and Book_Files(KB_Files, language)
                    strTempXmlName = strPath & "Book_" & strFolder & "_Temporary.xml"
                    ' Passing the folder makes Book_Path in the temporary file the project name
                    ' plus this folder, e.g. "PROJ\Intro" when gstrProjectName is "PROJ".
                    Call createtemporaryXmlFile(strTempXmlName, strBookAcro, strFolder)

                    ''Parse this file
                    xmlRdr.parseURL(strTempXmlName)

                    ' The dynamic query applies only when mintMode is 4, which happens only in a
                    ' TOC run, and mstrDynQuery is set. A query that matches no node in this book
                    ' ends the method without logging, so books the query does not match are
                    ' skipped silently.
                    If (mintMode = 4 And mstrDynQuery <> Nothing) Then
                        mobjDynXMLNode = objXMLDOM.SelectSingleNode(mstrDynQuery)
                        If Not mobjDynXMLNode Is Nothing Then
                            ' Under the matched node, HFile entries are taken from its Heading
                            ' children here and from its direct HFile children below.
                            mobjXMLNodeList = mobjDynXMLNode.SelectNodes("Heading/HFile")
                        Else
                            Exit Sub
                        End If
                    Else
                        ' Without a query every HFile in the book is taken, at any depth.
                        mobjXMLNodeList = objXMLDOM.GetElementsByTagName("HFile")
                    End If

                    ' The second test lets a query node whose only files are direct HFile children
                    ' proceed. The first call then gets an empty list, and only the second call
                    ' indexes anything.
                    If mobjXMLNodeList.Count <> 0 OrElse (mobjDynXMLNode IsNot Nothing AndAlso mobjDynXMLNode.SelectNodes("HFile").Count <> 0) Then
                        Call mParseBookContent(mobjXMLNodeList, strPath)

                        If (mintMode = 4 And mstrDynQuery <> Nothing) Then
                            mobjXMLNodeList = mobjDynXMLNode.SelectNodes("HFile")
                            Call mParseBookContent(mobjXMLNodeList, strPath)
                        End If

                    Else
                        ' No HFile at all is logged and counted, though the book's own file and
                        ' its temporary file have already been handled above.
                        mobjErrorStreamWrite.WriteBlankLines(2)
                        mobjErrorStreamWrite.WriteLine("#################################")
                        mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILE) & vstrBookPath)
                        mobjErrorStreamWrite.WriteLine(LoadResString(128))
                        mobjErrorStreamWrite.WriteLine("#################################")
                        mintErrorCount = mintErrorCount + 1
                    End If
                Catch objException As Exception
                    ' Besides the log entry, the exception text is shown to the user.
                    MsgBox(objException.Message)
                    mobjErrorStreamWrite.WriteBlankLines(2)
                    mobjErrorStreamWrite.WriteLine("#################################")
                    mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILE) & vstrBookPath)
                    mobjErrorStreamWrite.WriteLine(LoadResString(129))
                    mobjErrorStreamWrite.WriteLine("#################################")
                    mintErrorCount = mintErrorCount + 1

                End Try
            Else
                mobjErrorStreamWrite.WriteBlankLines(2)
                mobjErrorStreamWrite.WriteLine("#################################")
                mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILE) & vstrBookPath)
                mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILENOTFOUND))
                mobjErrorStreamWrite.WriteLine("#################################")
                mintErrorCount = mintErrorCount + 1
            End If

        Catch
            ' Exceptions outside the inner Try, such as from creating the SAX reader, are only
            ' shown, not logged.
            MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mGenerateWordsFromBook", vbCritical)

        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mParseBookContent                                          ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrSourcePath  :  the file or folder to search
    '' 
    Private Sub mParseBookContent(ByVal vobjElemList As Xml.XmlNodeList, ByVal vstrTocPath As String)

        ' Indexes the files listed by HFile elements, resolving each name against the book folder.
        ' Names are recorded in marrsFilesParsed so that each is indexed once per run. For each
        ' new file it updates the form, raises FileProcessed and calls mGenerateWords. The stop
        ' flag is checked before each entry and again after DoEvents.
        Dim i As Integer
        Dim mobjXMLNode As Xml.XmlNode
        Dim strFileName As String
        Dim intTempCount As Integer
        Dim intCount As Integer


        On Error GoTo L0
        ' The progress labels and bar are set for book runs; in a TOC run the form shows only the
        ' parsed file name.
        If mintTypeOfFile = 1 Then
            If mblShowWordList Then
                wordlistfrm.DefInstance.lblMainFile.Text = LoadResString(131)
                wordlistfrm.DefInstance.lblSubFile.Text = LoadResString(132)
                wordlistfrm.DefInstance.pbWordListStatus.Max = vobjElemList.Count
            End If
        End If

        For i = 0 To vobjElemList.Count - 1
            If gbSearchStop = True Then
                Exit Sub
            End If
            ' The file name is the InnerText of the element's first child, normally its text node,
            ' e.g. "chap1.htm" for <HFile>chap1.htm</HFile>.
            mobjXMLNode = vobjElemList.Item(i).FirstChild
            Err.Clear() : intTempCount = 0
            ' Resume Next lets UBound fail on the erased list at the start of a run: intTempCount
            ' then stays 0 and intCount stays -1, so the first file goes to index 0. The setting
            ' stays in force for the rest of the method, so later errors in this loop are skipped
            ' instead of reaching L0.
            On Error Resume Next
            intTempCount = UBound(marrsFilesParsed) + 1

            intCount = -1
            intCount = UBound(marrsFilesParsed)
            ' The match is exact and case-sensitive. A file listed under several headings or books
            ' is indexed once in a run; mGet_Words clears the list.
            Do While intCount >= 0
                If mobjXMLNode.InnerText = marrsFilesParsed(intCount) Then
                    Exit Do
                End If
                intCount = intCount - 1
            Loop

            ' A new name is added to the list before its file is read, so even a file that fails
            ' to read is not tried again in this run.
            If intCount < 0 Then
                ReDim Preserve marrsFilesParsed(intTempCount)
                marrsFilesParsed(intTempCount) = mobjXMLNode.InnerText
                ' Example: folder "C:\KB\Intro\" and name "sub\chap1.htm" give
                ' "C:\KB\Intro\sub\chap1.htm", while mstrFileName keeps "sub\chap1.htm" for the
                ' word lines.
                strFileName = vstrTocPath & mobjXMLNode.InnerText
                mstrFileName = mobjXMLNode.InnerText
                If mintTypeOfFile = 0 Then
                    If mblShowWordList Then
                        wordlistfrm.DefInstance.lblFileParsed.Text = mobjXMLNode.InnerText
                    End If
                ElseIf mintTypeOfFile = 1 Then
                    If mblShowWordList Then
                        ' Shows the entries still to come: for 10 entries, the first shows 9.
                        wordlistfrm.DefInstance.lblMainFileCount.Text = CStr(vobjElemList.Count - 1 - (i))
                        wordlistfrm.DefInstance.lblSubFileName.Text = mobjXMLNode.InnerText
                        ' The value is i + 1 against a maximum of the list count, so the bar fills
                        ' on the last entry.
                        wordlistfrm.DefInstance.pbWordListStatus.Value = i + 1
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
                ' Checked after DoEvents so that a stop requested from the form takes effect
                ' before the next file is read.
                If gbSearchStop = True Then
                    Exit Sub
                End If
                Call FileProcessed(mobjXMLNode.InnerText)
                Call mGenerateWords(strFileName)
            End If
        Next
        Exit Sub

L0:
        ' Reached only while On Error GoTo L0 is in force, that is, before the first entry
        ' switches to Resume Next.
        MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mParseBookContent", MsgBoxStyle.Critical)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateWords                                               ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Sub mGenerateWords(ByVal vstrFileName As String)

        ' Reads the text of one file by its extension and feeds it through
        ' mcheckForSingleFileParsing and mGenerateNonCodeWords. XML and HTML files are read as
        ' text lines, PDF through the Acrobat automation objects, TXT as text lines, and DOC
        ' through a hidden Word instance. Missing files with a supported extension are logged and
        ' counted; other extensions are ignored. strParse puts a space before each line or
        ' fragment, so words at line ends stay apart.
        Dim lnoofChar As Integer
        Dim strParse As String
        Dim lintTextNo As Short
        Dim mlVariableCt As Integer
        Dim objTextStream As Scripting.TextStream
        Dim tmpCurTime1, tmpCurTime2, tmpDiff As String
        Dim objWordRange As Word.Range
        Dim objWordApp As Word.Application
        Dim objWordDoc As Word.Document
        On Error GoTo L0

        ' The extension tests compare the last four or five characters without regard to case, so
        ' "Page.HTM" and "page.htm" both match; ".html" needs the five-character test.
        If StrComp(Right(vstrFileName, 4), ".txt", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 4), ".htm", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 5), ".html", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 4), ".pdf", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 4), ".doc", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 4), ".xml", CompareMethod.Text) = 0 Then

            If Not File.Exists(vstrFileName) Then
                ' Resume Next keeps a failed log write from aborting the method. The extension
                ' branches below then find the file missing and skip it.
                On Error Resume Next
                mobjErrorStreamWrite.WriteBlankLines(2)
                mobjErrorStreamWrite.WriteLine("#################################")
                mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILE) & vstrFileName)
                mobjErrorStreamWrite.WriteLine(LoadResString(gIDS_FILENOTFOUND))
                mobjErrorStreamWrite.WriteLine("#################################")
                mintErrorCount = mintErrorCount + 1
            End If
        End If

        Err.Clear()
        On Error GoTo L0

        ''Proceed
        If StrComp(Right(vstrFileName, 4), ".xml", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 4), ".htm", CompareMethod.Text) = 0 _
        Or StrComp(Right(vstrFileName, 5), ".html", CompareMethod.Text) = 0 Then

            If File.Exists(vstrFileName) Then

                objTextStream = mobjfileSystem.OpenTextFile(vstrFileName, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateUseDefault)
                strParse = ""

                Do While Not objTextStream.AtEndOfStream

                    System.Windows.Forms.Application.DoEvents()
                    ' Each line is prefixed with a space, so "alpha" on one line and "beta" on the
                    ' next become " alpha beta" rather than one joined word.
                    strParse = strParse & " " & objTextStream.ReadLine
                Loop

                objTextStream.Close()
                ' mcheckForSingleFileParsing can replace the text, with transformed HTML, headings
                ' or the bookmarked part, before any words are taken from it.
                Call mcheckForSingleFileParsing(strParse, vstrFileName)
                objTextStream = Nothing
                Call mGenerateNonCodeWords(strParse, vstrFileName)

            End If

        End If

        If StrComp(Right(vstrFileName, 4), ".pdf", CompareMethod.Text) = 0 Then

            If File.Exists(vstrFileName) Then

                ''''''''''''''''''''''''''''''''''
                ''Check Whether Acrobat Is Installed Or not
                ''''''''''''''''''''''''''''''''''
                If CheckAdobeWriterInstalled() Then

                    ' The rectangle object is reused for every page and set below to cover the
                    ' whole page.
                    mobjRectAry = CreateObject("AcroExch.Rect")
                    mobjPDF = CreateObject("acroexch.pddoc")

                    If mblShowPDFMessage = False Then
                        mblShowPDFMessage = True
                    End If

                    ' Open returns False for a file the PDF library cannot open. Then no page is
                    ' read and strParse stays empty, so mGenerateNonCodeWords writes nothing.
                    mboolOpenResult = mobjPDF.Open(vstrFileName)

                    If mboolOpenResult = True Then
                        mintPageCount = mobjPDF.GetNumPages

                        For mintPageNumber = 0 To mintPageCount - 1
                            System.Windows.Forms.Application.DoEvents()
                            mobjPDFPage = mobjPDF.AcquirePage(mintPageNumber)
                            mobjRect = mobjPDFPage.GetSize

                            ' GetSize gives the page width in x and height in y, and the rectangle
                            ' from (0, 0) to (x, y) selects all text on the page. Pages are
                            ' numbered from 0. Example: a 612 by 792 page gives Left 0, Right 612,
                            ' Top 792, Bottom 0.
                            mobjRectAry.Left = 0
                            mobjRectAry.Right = mobjRect.x
                            mobjRectAry.Top = mobjRect.y
                            mobjRectAry.bottom = 0

                            mobjTxtStream = mobjPDF.CreateTextSelect(mintPageNumber, mobjRectAry)

                            ' Text elements are appended in the order the selection returns them,
                            ' each preceded by a space.
                            For lintTextNo = 0 To CShort(mobjTxtStream.GetNumText - 1)
                                System.Windows.Forms.Application.DoEvents()
                                strParse = strParse & " " & mobjTxtStream.GetText(lintTextNo)

                            Next

                            mobjTxtStream = Nothing
                            mobjRect = Nothing
                            mobjPDFPage = Nothing
                        Next
                    End If

                    mobjPDF = Nothing
                    mobjRectAry = Nothing

                    Call mcheckForSingleFileParsing(strParse, vstrFileName)
                    Call mGenerateNonCodeWords(strParse, vstrFileName)

                Else
                    MsgBox(LoadResString(gIDS_ACROBAT_WRITER_NOT_INSTALLED), MsgBoxStyle.Information)
                End If
            End If
        End If

        If StrComp(Right(vstrFileName, 4), ".txt", CompareMethod.Text) = 0 Then

            If File.Exists(vstrFileName) Then

                ' The TXT branch reads the same way as the HTML branch, but without a DoEvents per
                ' line.
                objTextStream = mobjfileSystem.OpenTextFile(vstrFileName, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateUseDefault)

                Do While Not objTextStream.AtEndOfStream
                    strParse = strParse & " " & objTextStream.ReadLine
                Loop

                objTextStream.Close()
                objTextStream = Nothing

                Call mcheckForSingleFileParsing(strParse, vstrFileName)
                Call mGenerateNonCodeWords(strParse, vstrFileName)

            End If

        End If

        If StrComp(Right(vstrFileName, 4), ".doc", CompareMethod.Text) = 0 Then
            ' bCheckifwordInstalled starts and quits a Word instance, so each .doc file costs one
            ' extra Word start before its own.
            If (bCheckifwordInstalled() = True) Then
                If File.Exists(vstrFileName) Then

                    ''Any Word document should be parsed by using Microsoft word and retrieve the word
                    objWordApp = New Word.Application
                    objWordApp.Visible = False

                    ' The third argument opens the document read-only, so the source file is not
                    ' changed.
                    objWordDoc = objWordApp.Documents.Open(vstrFileName, , True)

                    ' Each range is one Word word; ranges containing the µ character are left out
                    ' of the text.
                    For Each objWordRange In objWordDoc.Words
                        If objWordRange.Text <> vbNullString Then
                            lnoofChar = InStr(objWordRange.Text, "µ")
                            If lnoofChar = 0 Then
                                strParse = strParse & " " & objWordRange.Text
                            End If
                        End If
                    Next objWordRange

                    objWordDoc.Close()
                    ' Word is quit without saving, before the collected text is processed.
                    objWordApp.Quit(False)


                    Call mcheckForSingleFileParsing(strParse, vstrFileName)
                    Call mGenerateNonCodeWords(strParse, vstrFileName)
                End If
            Else
                ' mblnWordPresent limits the not-installed message to once per run; mGet_Words
                ' clears it.
                If mblnWordPresent = False Then
                    MsgBox(LoadResString(gIDS_WORD_NOT_INSTALLED), MsgBoxStyle.Information)
                    mblnWordPresent = True
                End If
            End If

        End If

        '-----------------------------------------------------------------------
        Exit Sub

' L0 releases the Acrobat objects and the text stream reference and reports the error. The words
' of that file are not written.
L0:
        mobjRectAry = Nothing
        mobjPDF = Nothing
        mobjPDFPage = Nothing
        mobjRect = Nothing
        mobjTxtStream = Nothing
        objTextStream = Nothing

        MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mGenerateWords", MsgBoxStyle.Critical)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mcheckForSingleFileParsing                                   ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Sub mcheckForSingleFileParsing(ByRef rstrparse As String, ByVal vstrFileName As String)

        ' Adjusts the text only for single-file runs (types 2 and 3); TOC and book runs get it
        ' back unchanged. Type 3 first turns an XML file into HTML and keeps only its headings.
        ' Any type 2 or 3 run with both bookmarks set then cuts the text to the bookmarked
        ' section. rstrparse is ByRef, so the caller's text is replaced.
        Try

            If mintTypeOfFile = 2 Or mintTypeOfFile = 3 Then

                If mintTypeOfFile = 3 Then

                    If InStr(1, vstrFileName, ".XML", CompareMethod.Text) <> 0 Then
                        rstrparse = mstrGenerateHTML(rstrparse, vstrFileName)
                        ' Renaming the file to "none" stops the bookmark step below from
                        ' transforming the XML a second time, since the text is already HTML.
                        vstrFileName = "none"
                    End If

                    ' mstrGenerateHeadings upper-cases the page, so type 3 words are stored in
                    ' upper case.
                    rstrparse = mstrGenerateHeadings(rstrparse)

                End If

                ' Bookmarks are used only when both names are non-empty; in mode 4 mGet_Words has
                ' already cleared the start name.
                If (mstrStartBookMark <> Nothing And mstrEndBookMark <> Nothing) Then

                    ' In type 2 an XML file is transformed here, before the bookmark search.
                    If InStr(1, vstrFileName, ".XML", CompareMethod.Text) <> 0 Then
                        rstrparse = mstrGenerateHTML(rstrparse, vstrFileName)
                    End If

                    rstrparse = mstrGenerateBookMarkContent(rstrparse)

                End If

                If mblShowWordList Then
                    If mintTypeOfFile >= 2 Then
                        ' The bar maximum becomes the text length plus one; mGenerateNonCodeWords
                        ' later sets the value to this maximum.
                        wordlistfrm.DefInstance.pbWordListStatus.Max = Len(rstrparse) + 1
                    End If
                End If
            End If


        Catch objException As Exception
            MsgBox("Function:clsWordRetriever::mCheckForSingleFileParsing" & objException.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mstrGenerateBookMarkContent                                  ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrGenerateBookMarkContent(ByVal vstrText As String) As String

        ' Cuts the text from just after the tag holding NAME="start" to the end of the first </A>
        ' after NAME="end"; NAME= is matched as InStr compares by default. Example: for '<A
        ' NAME="s">x</A> body <A NAME="e">y</A> rest' with bookmarks s and e, the result is 'x</A>
        ' body <A NAME="e">y</A>'. A missing bookmark makes InStr receive a start of 0, which
        ' throws, and the Catch returns the text whole.
        Dim lngStrngBeginPos As Integer
        Dim lngStrngEndPos As Integer
        Dim lngStrngLength As Integer

        Try

            lngStrngBeginPos = InStr(vstrText, "NAME=" & Chr(34) & mstrStartBookMark & Chr(34))
            lngStrngBeginPos = InStr(lngStrngBeginPos, vstrText, ">")
            lngStrngBeginPos = lngStrngBeginPos + 1
            lngStrngEndPos = InStr(vstrText, "NAME=" & Chr(34) & mstrEndBookMark & Chr(34))
            lngStrngEndPos = InStr(lngStrngEndPos, vstrText, "</A>")
            ' Adding 3 moves from the < of </A> to its closing >, so the end tag is included in
            ' the cut.
            lngStrngEndPos = lngStrngEndPos + 3

            If lngStrngBeginPos <> 0 And lngStrngEndPos <> 0 Then
                lngStrngLength = lngStrngEndPos - lngStrngBeginPos + 1
                vstrText = Mid(vstrText, lngStrngBeginPos, lngStrngLength)
            End If

            mstrGenerateBookMarkContent = vstrText

        Catch objException As Exception
            mstrGenerateBookMarkContent = vstrText
        End Try

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mstrGenerateHTML                                   ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrGenerateHTML(ByVal vstrXML As String, ByVal vstrFileName As String) As String

        ' Applies an XML file's own stylesheet. It finds <?xml-stylesheet in the text without
        ' regard to case, reads the href value and resolves it against the file's folder. If that
        ' stylesheet exists, it loads the file from disk and the stylesheet into MSXML documents
        ' and returns the transform result. With no processing instruction, no stylesheet file or
        ' any error, the text passed in is returned unchanged.
        Dim strParseArray() As String
        Dim i As Integer
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strXSLFile As String
        Dim strStylesheetFile As String
        Dim strPath As String
        Dim objXMLContentDOM As MSXML2.DOMDocument40
        Dim objStyleSheetDOM As MSXML2.DOMDocument40

        Try

            objXMLContentDOM = New MSXML2.DOMDocument40
            objStyleSheetDOM = New MSXML2.DOMDocument40
            strParseArray = Split(vstrFileName, "\")
            For i = 0 To UBound(strParseArray) - 1
                strPath = strPath & strParseArray(i) & "\"
            Next

            intStart = InStr(UCase(vstrXML), "<?XML-STYLESHEET")
            If intStart <> 0 Then
                ' Adding 6 skips the six characters of HREF=" so intStart points at the first
                ' character of the value, which ends at the next quote. Positions found in the
                ' upper-cased copy are used on the original text. Example: href="kb.xsl" in a file
                ' in C:\Docs yields kb.xsl, resolved to C:\Docs\kb.xsl.
                intStart = InStr(intStart, UCase(vstrXML), "HREF=" & Chr(34))
                intStart = intStart + 6
                intEnd = (InStr(intStart, vstrXML, Chr(34)))
                strXSLFile = Mid(vstrXML, intStart, intEnd - intStart)
                strStylesheetFile = mobjfileSystem.GetAbsolutePathName(strPath & strXSLFile)
                If (System.IO.File.Exists(strStylesheetFile)) Then
                    ' The content is reloaded from vstrFileName, so the text mGenerateWords
                    ' already read is replaced by the transform of the file on disk.
                    objXMLContentDOM.load(vstrFileName)
                    objStyleSheetDOM.load(strStylesheetFile)
                    vstrXML = objXMLContentDOM.transformNode(objStyleSheetDOM)
                End If
            End If

            mstrGenerateHTML = vstrXML

            objXMLContentDOM = Nothing
            objStyleSheetDOM = Nothing
        Catch
            objXMLContentDOM = Nothing
            objStyleSheetDOM = Nothing
            mstrGenerateHTML = vstrXML
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mstrGenerateHeadings                           ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrGenerateHeadings(ByVal vstrPage As String) As String

        ' Keeps only the heading elements of an HTML page. The page is upper-cased, and the HTML,
        ' HEAD and HH tags are removed first because they also begin with <H. Every span from "<H"
        ' to the next "</H" plus five characters is then concatenated. Example:
        ' "<H1>INTRO</H1><P>X</P><H2>USE</H2>" gives "<H1>INTRO</H1><H2>USE</H2>". A page with no
        ' heading pair is returned whole, upper-cased.
        Dim lngOpenPos As Integer
        Dim lngClosePos As Integer
        Dim lngLen As Integer
        Dim strGentext As String

        Try
            lngOpenPos = 1
            lngClosePos = 1
            vstrPage = UCase(vstrPage)

            vstrPage = Replace(vstrPage, "<HTML>", "")
            vstrPage = Replace(vstrPage, "</HTML>", "")
            vstrPage = Replace(vstrPage, "<HEAD>", "")
            vstrPage = Replace(vstrPage, "</HEAD>", "")
            vstrPage = Replace(vstrPage, "<HH>", "")
            vstrPage = Replace(vstrPage, "</HH>", "")

            lngOpenPos = InStr(1, vstrPage, "<H")
            lngClosePos = InStr(1, vstrPage, "</H")

            If lngOpenPos = 0 Or lngClosePos = 0 Or lngClosePos < lngOpenPos Then
                mstrGenerateHeadings = vstrPage
                Exit Function
            End If

            While lngOpenPos <> 0 And lngClosePos <> 0 And lngClosePos > lngOpenPos
                ' Five characters cover a closing tag such as </H1>, so each span ends with its
                ' own end tag: for "<H1>INTRO</H1>" at position 1 the close is at 10, giving a
                ' length of 14.
                lngLen = lngClosePos - lngOpenPos + 5

                strGentext = strGentext & Mid(vstrPage, lngOpenPos, lngLen)

                lngOpenPos = InStr(lngClosePos + 1, vstrPage, "<H")
                lngClosePos = InStr(lngClosePos + 1, vstrPage, "</H")

            End While

            mstrGenerateHeadings = strGentext

        Catch objException As Exception
            mstrGenerateHeadings = vstrPage
        End Try

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mGenerateNonCodeWords                                       ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 

    Private Sub mGenerateNonCodeWords(ByVal vstrParse As String, ByVal vstrFileName As String)

        ' Turns raw text into word lines. It strips markup and entities and blanks unmatched
        ' braces. It then splits the text into tokens, by spaces for English or an empty language
        ' ID and through Word otherwise. Each token is cleaned and may be split again, and the
        ' pieces are collected with mConcatinateToArray and written through
        ' mConcatinateToFinalString. Empty text writes nothing.
        Dim lstrSplitWords() As String
        Dim lstrWordParts() As String
        Dim lstrTempWords(0) As String
        Dim lstrWordsArray(0) As String
        Dim v As Integer
        Dim w As Integer
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            Dim strTempWord As String
            Dim strPath As String
            Dim strMydocuments As String
            Dim strTempPath As String
            Dim objStream As System.IO.StreamWriter
            Dim retry As Boolean = False

            ' The My Documents folder is read from the current user's Shell Folders key. The
            ' temporary document path built from it is used only by GetWords for other languages.
            ' A missing key or value raises here or in Combine and lands in the Catch below.
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            strMydocuments = regKey.GetValue("Personal")
            strPath = IO.Path.Combine(strMydocuments, "SearchWords_Temp.doc")

            If mblShowWordList Then
                wordlistfrm.DefInstance.fraWordListGeneral.Visible = False
                wordlistfrm.DefInstance.fraWordListStatus.Visible = True
                wordlistfrm.DefInstance.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
            ' An empty string compares equal to Nothing here, so a file with no text skips the
            ' word steps.
            If vstrParse <> Nothing Then
                vstrParse = mstrRemoveHTMLXML(vstrParse)
                ' Braces are balanced after markup removal, because decoded &lt and &gt entities
                ' can bring back lone < and > characters.
                Call mCheckForInvalidBraces(vstrParse)
                If gstrLangID = "ENU" Or Trim(gstrLangID) = "" Then
                    lstrSplitWords = Split(vstrParse, " ")
                Else
                    lstrSplitWords = GetWords(vstrParse, strPath)
                End If

                For v = 0 To UBound(lstrSplitWords)
                    strTempWord = Trim(lstrSplitWords(v))
                    If strTempWord <> Nothing Then

                        '' Any special Characters like Threedots and quotes are to be removed from the words
                        strTempWord = mstrRemoveSpecialCharecters(strTempWord)

                        strTempWord = Trim(strTempWord)
                        ' Cleaning can turn characters inside a token into spaces, e.g. "a[1]"
                        ' becomes "a 1 ", so the token is split again into "a" and "1".
                        lstrWordParts = Split(strTempWord, " ")

                        For w = 0 To UBound(lstrWordParts)

                            If lstrWordParts(w) <> Nothing Then
                                Call mConcatinateToArray(lstrWordParts(w), lstrWordsArray)

                            End If
                        Next w
                    End If
                Next v

                ' Words go into lstrWordsArray from index 1 upward; index 0 stays empty and is
                ' skipped when written.
                Call mConcatinateToFinalString(lstrWordsArray, vstrFileName)
            End If

            If mintTypeOfFile >= 2 Then
                If mblShowWordList Then
                    wordlistfrm.DefInstance.pbWordListStatus.Value = wordlistfrm.DefInstance.pbWordListStatus.Max
                End If
            End If

        Catch objException As Exception

            MsgBox("Error: " & objException.Message & vbCr & " clsWordRetriever::mGenerateNonCodeWords", MsgBoxStyle.Critical)
        Finally
            regKey = Nothing
        End Try
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mCheckForInvalidBraces                                      ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  rstrparse  :  the text to check
    '' 

    Private Sub mCheckForInvalidBraces(ByRef rstrparse As String)

        ' Blanks every (, [, { or < without a partner and every closing one without an opener, one
        ' brace kind per pass, replacing each with a space. Kinds are checked separately, so
        ' "[a(b]c)" is left alone because each kind balances on its own. mlOpenBracePos is a stack
        ' of opener positions from slot 1 upward, with mlBeginCounter as its top.
        Dim larrBeginBraces(3) As String
        Dim larrEndBraces(3) As String
        Dim mlOpenBracePos() As Integer
        Dim mlBeginCounter As Integer
        Dim mlEndCounter As Integer
        Dim mlStrLen As Integer
        Dim mstrOneChar As String

        Try

            larrBeginBraces(0) = "("
            larrBeginBraces(1) = "["
            larrBeginBraces(2) = "{"
            larrBeginBraces(3) = "<"

            larrEndBraces(0) = ")"
            larrEndBraces(1) = "]"
            larrEndBraces(2) = "}"
            larrEndBraces(3) = ">"

            ReDim Preserve mlOpenBracePos(mlBeginCounter) 'subscript OUT of range
            For lnoBracesLevel As Integer = 0 To 3
                mlBeginCounter = 0
                mlStrLen = Len(rstrparse)
                For mlEndCounter = 1 To mlStrLen
                    mstrOneChar = Mid(rstrparse, mlEndCounter, 1)
                    If mstrOneChar = larrBeginBraces(lnoBracesLevel) Then
                        mlBeginCounter = mlBeginCounter + 1
                        ReDim Preserve mlOpenBracePos(mlBeginCounter)
                        mlOpenBracePos(mlBeginCounter) = mlEndCounter
                    End If
                    If mstrOneChar = larrEndBraces(lnoBracesLevel) Then
                        ' mlOpenBracePos(0) is never set to anything but 0. A closing brace met while
                        ' the stack is empty therefore finds 0 here and is blanked instead of
                        ' popping a partner.
                        If mlOpenBracePos(mlBeginCounter) = 0 Then
                            ' Each replacement swaps one character for one space, so the length of
                            ' rstrparse never changes and the positions kept in mlOpenBracePos stay
                            ' valid. Example: "a(b))c(" becomes "a(b) c ", because the second ")"
                            ' has no partner and the "(" at position 7 is never closed.
                            rstrparse = Left(rstrparse, mlEndCounter - 1) & " " & Right(rstrparse, Len(rstrparse) - mlEndCounter)
                        Else
                            mlOpenBracePos(mlBeginCounter) = 0
                            mlBeginCounter = mlBeginCounter - 1
                        End If
                    End If
                Next mlEndCounter
                ' Openers still on the stack after the scan are blanked. Each pass works on the
                ' text as the previous pass left it.
                For mlEndCounter = 1 To mlBeginCounter
                    If mlOpenBracePos(mlEndCounter) <> 0 Then
                        rstrparse = Left(rstrparse, mlOpenBracePos(mlEndCounter) - 1) & " " & Right(rstrparse, Len(rstrparse) - mlOpenBracePos(mlEndCounter))
                    End If
                Next mlEndCounter

            Next lnoBracesLevel

        Catch objException As Exception
            MsgBox("Function:clsWordRetriever::mCheckForInvalidBraces" & objException.Message, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mConcatinateToArray                                        ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Sub mConcatinateToArray(ByVal vstrCurWord As String, ByRef rarrsWords() As String)

        Dim iCharcter As Integer
        On Error GoTo L0

        ''Error Handling 
        vstrCurWord = Trim(vstrCurWord)
        If gstrLangID = "ENU" Or Trim(gstrLangID) = "" Then
            If Len(vstrCurWord) = 1 Then

                iCharcter = Asc(vstrCurWord)

                ' Codes 48 to 57, 65 to 90 and 97 to 122 are the ASCII digits and letters. In
                ' other languages single characters are always kept.
                If (iCharcter < 48 Or iCharcter > 57) And (iCharcter < 65 Or iCharcter > 90) And (iCharcter < 97 Or iCharcter > 122) Then
                    Exit Sub
                End If
            End If
        End If
        ''To ELiminate the words like What.Here for Lang other than English
        If InStr(vstrCurWord, ".") = 0 Then

            On Error Resume Next
            ' If the array was never dimensioned, UBound fails and Resume Next moves on. The array
            ' is then created with bound 1, so index 0 stays empty and the word goes to index 1.
            ReDim Preserve rarrsWords(UBound(rarrsWords) + 1)

            If Err.Number <> 0 Then
                ReDim Preserve rarrsWords(1)
            End If
            rarrsWords(UBound(rarrsWords)) = vstrCurWord
        Else

            On Error Resume Next

            ' WWW is tested on the upper-cased word, so www and WWW both drop the token.
            If (InStr(UCase(vstrCurWord), "WWW") = 0) Then
                ReDim Preserve rarrsWords(UBound(rarrsWords) + 1)

                If Err.Number <> 0 Then
                    ReDim Preserve rarrsWords(1)
                End If
                rarrsWords(UBound(rarrsWords)) = vstrCurWord
            End If
        End If

        Exit Sub


L0:
        MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsWordRetriever::mConcatinateToArray", MsgBoxStyle.Critical)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     mConcatinateToFinalString                                  ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Sub mConcatinateToFinalString(ByRef rarrsWords() As String, ByVal vstrFileName As String)

        Try
            Dim lbFirstLetterStr As Boolean
            Dim lintAsci As Integer
            Dim i As Integer
            Dim lstrFirstLetter As String
            Dim lstrFolderPath As String
            Dim lstrFilePath As String
            Dim lstrWordFilePath As String

            ' The file name written comes from mstrFileName, which the caller sets, not from the
            ' path passed in.
            vstrFileName = mstrFileName
            For i = 0 To UBound(rarrsWords)
                If mblShowWordList Then
                    wordlistfrm.DefInstance.Refresh()
                End If
                lbFirstLetterStr = False
                ''code for KB
                lstrWordFilePath = "File" & ":" & gstrBookFolder & "\" & vstrFileName
                '' Not to add the Blank line for a txt,htm, doc
                'and other files
                If Trim(rarrsWords(i)) <> "//--" And _
                rarrsWords(i) <> Nothing Then

                    ' Example: "Valve" from intro.htm in book folder Intro gives
                    ' "Valve%%File:Intro\intro.htm". The field is read by mstrGenerateFileName and
                    ' menterSearchWordstoFile, so it must be set before both calls.
                    mstrFinalWords = rarrsWords(i) & "%%" & lstrWordFilePath  ''Added the File name for searching in retrieving the file name


                    ''Error trapping: what if the List contains only //--
                    If Len(Trim(mstrFinalWords)) >= 1 Then
                        ' The first character is upper-cased, so "valve" and "Valve" share the V
                        ' folder.
                        lstrFirstLetter = UCase(Mid(mstrFinalWords, 1, 1))

                        ''Determine the Output file path depending upon the first character 
                        lintAsci = AscW(lstrFirstLetter)
                        ' For English or no language ID, letters get a folder per letter, digits
                        ' go to _Num, and anything else goes to _Spec. For other languages only
                        ' digits are grouped, and every other first character gets its own folder.
                        ' Example: "42psi" goes to _Num, and "#tag" in English goes to _Spec.
                        If gstrLangID = "ENU" Or Trim(gstrLangID) = "" Then
                            If (lintAsci >= 65 And lintAsci <= 90) Or (lintAsci >= 97 And lintAsci <= 122) Then
                                lstrFolderPath = mstrOutPutFile & lstrFirstLetter & "\"
                            ElseIf (lintAsci >= 48 And lintAsci <= 57) Then
                                lstrFolderPath = mstrOutPutFile & "_Num\"

                            Else
                                lstrFolderPath = mstrOutPutFile & "_Spec\"
                            End If
                        Else
                            If (lintAsci >= 48 And lintAsci <= 57) Then
                                lstrFolderPath = mstrOutPutFile & "_Num\"
                            Else
                                lstrFolderPath = mstrOutPutFile & lstrFirstLetter & "\"
                            End If
                        End If

                        ' The dummy file name makes mbCreateFilePath create the whole folder path;
                        ' the segment holding test.txt is skipped, so no file is made.
                        Call mbCreateFilePath(lstrFolderPath & "test.txt")

                        lstrFilePath = mstrGenerateFileName(rarrsWords, lstrFirstLetter, lstrFolderPath, i)

                        Call menterSearchWordstoFile(lstrFilePath)

                    End If
                End If
            Next i
        Catch objException As Exception

        End Try
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mstrGenerateFileName                              ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrGenerateFileName(ByRef rarrsWords() As String, ByVal vstrFirstLetter As String, ByVal vstrFolderPath As String, ByVal vlCount As Integer) As String
        ''Error Handling 
        Dim lbFirstLetterStr As Boolean
        ' Chooses the text file inside the chosen folder. A first character listed in
        ' KB_Delimiter.xml for the language or GENERAL, or a < or >, gives Misc.txt. A
        ' one-character word gives its own character. A non-digit start gives the first two
        ' characters when the second is a letter, otherwise only the first. A digit start gives
        ' <digit>(X).txt. Examples: "Valve" gives VA.txt, "A-1" A.txt, "x" X.txt, "42psi"
        ' 4(X).txt.
        Dim lintAsci As Integer
        Dim lstrSecondLetter As String
        Dim lstrSeconLetterPath As String
        Dim larrDelimiters() As String

        Try


            lintAsci = AscW(Trim(vstrFirstLetter))

            ' The delimiter file is loaded and parsed again for every word written. If it cannot
            ' be read, GetDelimiters returns Nothing and no word goes to Misc.txt, not even one
            ' starting with < or >.
            larrDelimiters = GetDelimiters(IO.Path.Combine(gstrKBServer, "KB_Delimiter.xml"), gstrLangID)

            If Not larrDelimiters Is Nothing Then
                lbFirstLetterStr = False

                If CheckDelimiter(larrDelimiters, vstrFirstLetter) Or vstrFirstLetter = "<" Or vstrFirstLetter = ">" Then
                    lbFirstLetterStr = True
                End If
            End If


            If lbFirstLetterStr = True Then
                lstrSeconLetterPath = vstrFolderPath & "Misc" & ".txt"
            ElseIf Len(Trim(rarrsWords(vlCount))) = 1 Then
                lstrSeconLetterPath = vstrFolderPath & vstrFirstLetter & ".txt"

            ElseIf lintAsci < 48 Or lintAsci > 57 Then
                ' mstrFinalWords begins with the word itself, so this is the word's second
                ' character; the word has at least two characters on this branch.
                lstrSecondLetter = UCase(Mid(mstrFinalWords, 2, 1))

                lintAsci = AscW(lstrSecondLetter)
                If (lintAsci >= 65 And lintAsci <= 90) Or (lintAsci >= 97 And lintAsci <= 122) Then
                    lstrSeconLetterPath = vstrFolderPath & vstrFirstLetter & lstrSecondLetter & ".txt"
                Else
                    lstrSeconLetterPath = vstrFolderPath & vstrFirstLetter & ".txt"
                End If
            Else
                lstrSeconLetterPath = vstrFolderPath & vstrFirstLetter & "(X).txt"
            End If

            mstrGenerateFileName = lstrSeconLetterPath
        Catch objException As Exception
            MsgBox("Function:clsWordRetriever::mstrGenerateFileName" & objException.Message, MsgBoxStyle.Critical)
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      S U B     menterSearchWordstoFile                                   ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Sub menterSearchWordstoFile(ByVal vstrFilePath As String)

        ' Appends mstrFinalWords, framed as $##$...$##$, to the given file, keeping one open
        ' stream per distinct path. The path is looked up linearly in marrsFileName. A new path
        ' grows both parallel arrays and opens its stream in append mode with create set, so a
        ' file left from an earlier run keeps its old lines. Example line:
        ' $##$Valve%%File:Intro\intro.htm$##$.
        Dim lIntCounter As Integer
        ''Error Handling 
        On Error Resume Next
        ' Under Resume Next, errors such as UBound on the erased list at the start of a run are
        ' stepped over. A failure to open or write a file loses that line without stopping the
        ' run, while the counter below still increases.
        For lIntCounter = 0 To UBound(marrsFileName)
            If marrsFileName(lIntCounter) = vstrFilePath Then
                Exit For
            End If
        Next lIntCounter

        ' After a full pass with no match the loop variable is one past the last index, which is
        ' the slot the new path takes.
        If lIntCounter > UBound(marrsFileName) Then
            ReDim Preserve marrsFileName(lIntCounter)
            ReDim Preserve marrobjTextsWrite(lIntCounter)
            marrsFileName(lIntCounter) = vstrFilePath
            marrobjTextsWrite(lIntCounter) = mobjfileSystem.OpenTextFile(vstrFilePath, Scripting.IOMode.ForAppending, True, Scripting.Tristate.TristateUseDefault)
        End If

        'code to handle special characters
        marrobjTextsWrite(lIntCounter).WriteLine("$##$" & mstrFinalWords & "$##$")

        mlnoofWords = mlnoofWords + 1

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mstrRemoveHTMLXML                                  ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrRemoveHTMLXML(ByVal vstrPage As String) As String

        ' Strips comments, script and style blocks and then every tag, decodes a few entities, and
        ' spaces out punctuation so it splits into separate tokens. It also deletes the characters
        ' Chr returns for codes 128 to 255 under the current code page. Each removed span becomes
        ' one space, so the words on either side stay apart.
        Dim arrstrStartExp(0 To 4) As String
        Dim arrstrEndExp(0 To 4) As String
        Dim intStartExp As Integer
        Dim intEndExp As Integer
        Dim intLen As Integer
        Dim lngCount As Integer
        Dim lngCount1 As Integer
        Dim mintRem As Integer
        Dim strRemove As String

        Try

            arrstrStartExp(0) = "<!--"
            arrstrStartExp(1) = "<SCRIPT"
            arrstrStartExp(2) = "<STYLE"
            arrstrStartExp(3) = "<"

            arrstrEndExp(0) = "-->"
            arrstrEndExp(1) = "</SCRIPT>"
            arrstrEndExp(2) = "</STYLE>"
            arrstrEndExp(3) = ">"

            For lngCount = 0 To 3
                ' The searches use an upper-cased copy, so <script> and <SCRIPT> both match; the
                ' positions are applied to the original text.
                intStartExp = InStr(UCase(vstrPage), arrstrStartExp(lngCount))
                intEndExp = InStr(UCase(vstrPage), arrstrEndExp(lngCount))
                ' mintRem is the length of the end marker, so each span reaches its last
                ' character: 3 for -->, 9 for </SCRIPT>, 8 for </STYLE> and 1 for >.
                Select Case lngCount
                    Case 0
                        mintRem = 3
                    Case 1
                        mintRem = 9
                    Case 2
                        mintRem = 8
                    Case 3
                        mintRem = 1
                End Select

                ' Each round takes the first start and the first end marker in the text, and
                ' Replace removes every copy of that exact span. Example: "a<b>c</b>d" gives "a c
                ' d". If the first > comes before the first <, as in "x > y <b>", the loop ends
                ' and the remaining tags stay.
                While intStartExp <> 0 And intEndExp <> 0 And intEndExp > intStartExp
                    System.Windows.Forms.Application.DoEvents()
                    intLen = intEndExp - intStartExp + mintRem
                    strRemove = Mid(vstrPage, intStartExp, intLen)
                    vstrPage = Replace(vstrPage, strRemove, Space(1))
                    intStartExp = InStr(UCase(vstrPage), arrstrStartExp(lngCount))
                    intEndExp = InStr(UCase(vstrPage), arrstrEndExp(lngCount))

                End While

            Next

            ' Entity replacements leave the trailing semicolon; mstrRemoveSpecialCharecters
            ' removes semicolons from each word later.
            vstrPage = Replace(vstrPage, "&NBSP", " ", 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&nbsp", " ")
            vstrPage = Replace(vstrPage, vbTab, " ", 1, -1, CompareMethod.Text)

            ' "&amp" is decoded first, so a double-escaped "&amp;lt;" becomes "&lt;" and then
            ' "<;".
            vstrPage = Replace(vstrPage, "&AMP", "&", 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&amp", " ")
            vstrPage = Replace(vstrPage, "&lt", "<", 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&LT", " ")

            vstrPage = Replace(vstrPage, "&GT", ">", 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&gt", " ")

            vstrPage = Replace(vstrPage, "&QUOT", Chr(34), 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&quot", Chr(34))
            vstrPage = Replace(vstrPage, "&APOS", "'", 1, -1, CompareMethod.Text)
            vstrPage = Replace(vstrPage, "&apos", "'")

            ' Brackets and braces are padded so they form tokens of their own, colons and commas
            ' vanish, and slashes, backslashes, equals signs and quotes are padded. Example:
            ' "f(x),y:z" becomes "f ( x ) y z" with extra spaces.
            vstrPage = Replace(vstrPage, "(", " ( ")
            vstrPage = Replace(vstrPage, ")", " ) ")
            vstrPage = Replace(vstrPage, "{", " { ")
            vstrPage = Replace(vstrPage, "}", " } ")
            vstrPage = Replace(vstrPage, ":", " ")
            vstrPage = Replace(vstrPage, ",", " ")
            vstrPage = Replace(vstrPage, "\", " \ ")
            vstrPage = Replace(vstrPage, "/", " / ")
            vstrPage = Replace(vstrPage, "=", " = ")
            vstrPage = Replace(vstrPage, Chr(34), " " & Chr(34) & " ")
            vstrPage = Replace(vstrPage, "&#32", " ")

            For lngCount = 128 To 255
                vstrPage = Replace(vstrPage, Chr(lngCount), "")
            Next

            mstrRemoveHTMLXML = vstrPage

        Catch objException As Exception
            MsgBox("Function:clsWordRetriever::mstrRemoveHTMLXML" & vbCr & objException.Message, MsgBoxStyle.Critical)
        End Try

    End Function


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mstrRemoveSpecialCharecters                        ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrRemoveSpecialCharecters(ByVal vstrCurWord As String) As String

        ' Cleans one token. It removes the first &...; span and every copy of it, trims
        ' non-alphanumeric characters at both ends for English, turns square brackets into spaces
        ' and drops semicolons. Example: "&#169;Valve;" becomes "Valve".
        Dim lintStart As Integer
        Dim lsngEnd As Integer
        Dim lsngLen As Integer
        Dim mstrRemove As String

        Try

            lintStart = InStr(vstrCurWord, "&")
            lsngEnd = InStr(vstrCurWord, ";")
            ' Only the span from the first & to the first ; is taken, and only when that ; comes
            ' after the &; otherwise the token is left as it is at this step.
            If lintStart <> 0 And lsngEnd <> 0 And lsngEnd > lintStart Then
                lsngLen = lsngEnd - lintStart + 1
                mstrRemove = Mid(vstrCurWord, lintStart, lsngLen)
                vstrCurWord = Replace(vstrCurWord, mstrRemove, Space(0), 1, -1)
            End If

            If gstrLangID = "ENU" Or Trim(gstrLangID) = "" Then
                vstrCurWord = mstrRemoveInvalidCharecters(vstrCurWord)
            End If

            vstrCurWord = mstrRemoveInvalidBraces(vstrCurWord)
            vstrCurWord = Replace(vstrCurWord, ";", "")

            mstrRemoveSpecialCharecters = vstrCurWord
        Catch objException As Exception
            mstrRemoveSpecialCharecters = vstrCurWord
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mstrRemoveInvalidCharecters                        ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrRemoveInvalidCharecters(ByVal vstrCurWord As String) As String

        ' Trims characters other than ASCII letters and digits from both ends of an English token
        ' longer than one character. At the start $ and & are also allowed, and the leading run of
        ' other characters is replaced by one space; a token made only of such characters becomes
        ' a single space. At the end ] is also allowed, and everything after the last allowed
        ' character is cut. Example: "...Hello!!" becomes " Hello", which the caller trims.
        Dim mlAsciiCode As Short
        Dim strCurChar As String
        Dim m As Integer
        Dim MlPrevAscii As Short
        Dim mstrPrev As String
        Dim mstrCurTemp As String

        Try
            If Len(vstrCurWord) > 1 And (gstrLangID = "ENU" Or Trim(gstrLangID) = "") Then
                mstrCurTemp = UCase(Mid(vstrCurWord, 1, 1))
                mlAsciiCode = Asc(mstrCurTemp)
                mstrPrev = mstrCurTemp

                If mlAsciiCode <> 36 And mlAsciiCode <> 38 And (mlAsciiCode < 48 Or mlAsciiCode > 57) And (mlAsciiCode < 65 Or mlAsciiCode > 90) And (mlAsciiCode < 97 Or mlAsciiCode > 122) Then
                    For m = 2 To Len(vstrCurWord)
                        strCurChar = UCase(Mid(vstrCurWord, m, 1))
                        MlPrevAscii = Asc(strCurChar)
                        If (MlPrevAscii > 47 And MlPrevAscii < 58) Or (MlPrevAscii > 64 And MlPrevAscii < 91) Or (MlPrevAscii > 96 And MlPrevAscii < 123) Then
                            ' Replace with a count of 1 removes only the first occurrence of the
                            ' collected prefix, which is the prefix itself.
                            vstrCurWord = Replace(vstrCurWord, mstrPrev, " ", 1, 1)
                            Exit For
                        Else
                            mstrPrev = mstrPrev & Chr(MlPrevAscii)
                            mstrCurTemp = strCurChar
                            mlAsciiCode = MlPrevAscii
                        End If
                    Next

                    If m > Len(vstrCurWord) Then
                        vstrCurWord = " "
                    End If
                End If
                ' The end check runs on the token as the start step left it, which may now begin
                ' with the space that replaced its prefix.
                mstrCurTemp = UCase(Mid(vstrCurWord, Len(vstrCurWord), 1))
                mlAsciiCode = Asc(mstrCurTemp)
                mstrPrev = mstrCurTemp
                If mlAsciiCode <> 93 And (mlAsciiCode < 48 Or mlAsciiCode > 57) And (mlAsciiCode < 65 Or mlAsciiCode > 90) And (mlAsciiCode < 97 Or mlAsciiCode > 122) Then

                    For m = Len(vstrCurWord) - 1 To 1 Step -1
                        strCurChar = UCase(Mid(vstrCurWord, m, 1))
                        MlPrevAscii = Asc(strCurChar)
                        If (MlPrevAscii = 93) Or (MlPrevAscii > 47 And MlPrevAscii < 58) Or (MlPrevAscii > 64 And MlPrevAscii < 91) Or (MlPrevAscii > 96 And MlPrevAscii < 123) Then
                            vstrCurWord = Mid(vstrCurWord, 1, m)
                            Exit For
                        Else
                            mstrPrev = Chr(MlPrevAscii) & mstrPrev
                            mstrCurTemp = strCurChar
                            mlAsciiCode = MlPrevAscii
                        End If
                    Next
                End If
            End If

            mstrRemoveInvalidCharecters = vstrCurWord

        Catch objException As Exception
            mstrRemoveInvalidCharecters = vstrCurWord
        End Try

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mstrRemovemInvalidBraces                           ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mstrRemoveInvalidBraces(ByVal vstrCurWord As String) As String

        Try

            ' Square brackets become spaces, so a token such as "arr[0]" splits into "arr" and "0"
            ' in mGenerateNonCodeWords.
            vstrCurWord = Replace(vstrCurWord, "]", " ")
            vstrCurWord = Replace(vstrCurWord, "[", " ")
            mstrRemoveInvalidBraces = vstrCurWord
        Catch objException As Exception
            mstrRemoveInvalidBraces = vstrCurWord
        End Try

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:      F U N C T I O N     mbCreateFilePath                           ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose:
    '' ARGUMENTS:
    ''   Passed in 
    ''      string  vstrFileName  :  the file or folder to search
    '' 
    Private Function mbCreateFilePath(ByVal vstrFilePath As String) As Boolean

        ' Creates every missing folder along a path, one segment at a time, and returns True when
        ' it finishes without error; any error returns False with no message. A segment containing
        ' test.txt is not created, so callers can pass a dummy file name to create only its
        ' folders. Example: "C:\Out\Search_Words\V\test.txt" creates C:\Out, then Search_Words,
        ' then V.
        Dim larrpath() As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim objFileSystem As Scripting.FileSystemObject

        Try
            objFileSystem = New Scripting.FileSystemObject

            vstrFilePath = Trim(vstrFilePath)
            larrpath = Split(vstrFilePath, "\")

            k = UBound(larrpath)

            ' A path with a drive letter starts from "C:", a rooted path without one ("\srv\kb")
            ' from "". Otherwise it must be UNC, where elements 0 and 1 are empty and the first
            ' folder built is "\\server\share".
            If InStr(vstrFilePath, ":") <> 0 Or Left(vstrFilePath, 2) <> "\\" Then
                vstrFilePath = larrpath(0)
                j = 1
            Else
                vstrFilePath = "\\" & larrpath(2)
                j = 3
            End If

            ' Each pass extends the path by one segment and creates it if absent. CreateFolder
            ' needs its parent to exist, hence the order from the root down.
            For i = j To k
                vstrFilePath = vstrFilePath & "\" & larrpath(i)

                If objFileSystem.FolderExists(vstrFilePath) = False Then
                    If InStr(vstrFilePath, "test.txt") = 0 Then
                        objFileSystem.CreateFolder(vstrFilePath)
                    End If
                End If

            Next

            mbCreateFilePath = True
            objFileSystem = Nothing

        Catch
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:     S U B     maddComment.
    '' Purpose: adds the comments to the xml doc..
    '' ARGUMENTS:
    ''          Passed in
    ''           MSXML2.IvbSAXContentHandler   -- XMl content handler.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub maddComment(ByRef robjXMLContent As MSXML2.IVBSAXContentHandler)
        ''Error Handling 
        Dim objLexicalHandler As MSXML2.IVBSAXLexicalHandler

        ' Writes six fixed comments, one of them today's date, through the lexical-handler side of
        ' the same writer. The assignment works because MXXMLWriter implements both handler
        ' interfaces.
        Try
            objLexicalHandler = robjXMLContent

            objLexicalHandler.comment("Example Corp, Control Division")
            objLexicalHandler.comment("Development Engineering-Engineering Tools")
            objLexicalHandler.comment("PST Knowledge Builder Search Data File ")
            objLexicalHandler.comment(Today)
            objLexicalHandler.comment("Version 0.1 ")
            objLexicalHandler.comment("Information 'kb@example.com'")

            objLexicalHandler = Nothing


        Catch
            MsgBox("Function:clsTextToXML::maddComment" & vbCr & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:     S U B     AddKeywordsToArray.
    '' Purpose: adds the keywords of the current book to the array..
    '' ARGUMENTS:
    ''          Passed in
    ''           String()   -- array of words.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub AddKeywordsToArray(ByRef arrswords() As String)
        ' Fills the array with the keywords listed for the current book in KB_SearchKeywords.xml,
        ' found in mstrProductpath. The book is selected by its Book_Name attribute. The array is
        ' sized to the child count plus one, and index 0 and the slots for blank keywords stay
        ' Nothing; these are skipped when written. Example: three Keywords children, one blank,
        ' give Nothing, k1, k2, Nothing. A missing file or book leaves the array as passed in.
        Dim Keyword_xml As Xml.XmlDocument
        Dim Key_elem As Xml.XmlElement
        Dim Key_subelem As Xml.XmlElement
        Dim strPath As String
        Dim strNodeName As String
        Dim Xnode As Xml.XmlNode
        Dim mlCount As Integer
        Try

            Keyword_xml = New Xml.XmlDocument
            ' mstrProductpath ends in a backslash, so the file name is appended directly.
            strPath = mstrProductpath & msSearchKeywords

            Try

                ''Load the document 
                Keyword_xml.Load(strPath)

                ' The name is placed in single quotes in the XPath. gstrBookName has had its
                ' apostrophes escaped by mstrCheckSpecialCharecters, so a quote in the name does
                ' not end the literal.
                strNodeName = "/Books/Book[@ Book_Name='" & gstrBookName & "']/Keywords"
                Key_elem = Keyword_xml.SelectSingleNode(strNodeName)

                If Not Key_elem Is Nothing Then

                    ''initialise the array 
                    ReDim arrswords(Key_elem.ChildNodes.Count)
                    mlCount = 1

                    ''  Get the number of word under each book
                    For Each Key_subelem In Key_elem.ChildNodes()
                        Try
                            If Trim(Key_subelem.InnerText) <> vbNullString Then
                                arrswords(mlCount) = Key_subelem.InnerText
                                mlCount = mlCount + 1
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                End If

            Catch
            End Try
        Catch
            MsgBox("Function:clsWordRetriver::AddKeywordsToArray" & Err.Description, MsgBoxStyle.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a one-heading book definition for a single indexed file. Book_Master holds a Book
    ''' element with the global book name, the acronym passed in, gstrProjectName as Book_Key, and a
    ''' Book_Path of the project plus the folder, or plus the book name when no folder is given.
    ''' Book_Headings holds one H1 Heading whose HName is the book name and whose HFile is
    ''' mstrFileName. The callers then parse it with the SAX reader.
    ''' </summary>
    Public Sub createtemporaryXmlFile(ByVal vstrPath As String, ByVal vstrBookAcro As String, Optional ByVal strFolder As String = Nothing)
        Dim atrs As MSXML2.SAXAttributes40
        Dim objFileSystem As Scripting.FileSystemObject
        Dim objTextStream As Scripting.TextStream
        Dim objCountent As MSXML2.IVBSAXContentHandler
        Dim objXMLWriter As MSXML2.MXXMLWriter40
        Dim larrsNameParts() As String
        Dim i As Integer
        Dim lstrXmlContentText As String
        Dim lastLinkFile As MSXML2.SAXXMLReader40
        Dim strKBServer As String

        Try
            objXMLWriter = New MSXML2.MXXMLWriter40
            atrs = New MSXML2.SAXAttributes40
            objFileSystem = New Scripting.FileSystemObject

            ' The file is created as Unicode, matching the utf-16 declaration written by hand
            ' because the writer omits its own.
            objTextStream = objFileSystem.CreateTextFile(vstrPath, True, True)
            objTextStream.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-16" & Chr(34) & "?>")
            objXMLWriter.indent = True
            objXMLWriter.omitXMLDeclaration = True

            objCountent = objXMLWriter
            objCountent.startDocument()
            objCountent.startElement("", "", "Book_Master", atrs)

            objCountent.startElement("", "", "Book", atrs)
            GenerateXMLTag(objCountent, atrs, "Book_Name", gstrBookName)
            GenerateXMLTag(objCountent, atrs, "Book_Acro", vstrBookAcro)

            ''''''''code for KB
            GenerateXMLTag(objCountent, atrs, "Book_Key", gstrProjectName) 'ProductID

            ''code for KB
            If Not strFolder = Nothing Then
                GenerateXMLTag(objCountent, atrs, "Book_Path", gstrProjectName & "\" & strFolder)
            Else
                GenerateXMLTag(objCountent, atrs, "Book_Path", gstrProjectName & "\" & gstrBookName)
            End If
            ''end for KB
            ''''''''''''''''''''''''

            objCountent.endElement("", "", "Book")

            objCountent.startElement("", "", "Book_Headings", atrs)

            atrs.addAttribute("", "", "level", "", "H1")

            ' The type attribute and gFPath come from substrings found anywhere in mstrFileName,
            ' tested in the order txt, htm, pdf. A name matching more than one gets more than one
            ' type attribute, and gFPath keeps the last match. Example: "guide.pdf" gives type
            ' pdf.
            If (InStr(mstrFileName, "txt")) <> 0 Then
                atrs.addAttribute("", "", "type", "", "txt")
                gFPath = "txt"
            End If
            If (InStr(mstrFileName, "htm")) <> 0 Then
                atrs.addAttribute("", "", "type", "", "htm")
                gFPath = "htm"
            End If
            If (InStr(mstrFileName, "pdf")) <> 0 Then
                atrs.addAttribute("", "", "type", "", "pdf")
                gFPath = "pdf"
            End If

            objCountent.startElement("", "", "Heading", atrs)

            ' Only index 0, the level attribute, is removed. A type attribute added above is still
            ' in the collection, so it is also written on HName before GenerateXMLTag clears the
            ' collection.
            atrs.removeAttribute(0)

            larrsNameParts = Split(mstrFileName, ".")
            GenerateXMLTag(objCountent, atrs, "HName", gstrBookName)
            GenerateXMLTag(objCountent, atrs, "HFile", mstrFileName)

            objCountent.endElement("", "", "Heading")

            objCountent.endElement("", "", "Book_Headings")
            objCountent.endElement("", "", "Book_Master")

            ' The writer's output follows the declaration line, and the file is closed before the
            ' callers parse it.
            objTextStream.Write(objXMLWriter.output)
            objTextStream.Close()

            atrs = Nothing
            objFileSystem = Nothing
            objCountent = Nothing
            objXMLWriter = Nothing

        Catch objException As Exception
            objTextStream = Nothing
            atrs = Nothing
            objFileSystem = Nothing
            objCountent = Nothing
            objXMLWriter = Nothing
            MsgBox("Function:clsWordRetriver::createtemporaryXmlFile" & objException.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same element writer as mGenerateXMLTag: a start tag with the current attributes, optional
    ''' text and the end tag, after which the attributes are cleared so the next element starts with
    ''' none.
    ''' </summary>
    Private Sub GenerateXMLTag(ByRef robjXMLContent As MSXML2.IVBSAXContentHandler, ByRef robjAtrs As MSXML2.SAXAttributes40, ByVal vstrTagName As String, ByVal vstrTagContent As String)

        Try
            ''Added For KB Stylesheet
            robjXMLContent.startElement("", "", vstrTagName, robjAtrs)

            If vstrTagContent <> "" Then
                robjXMLContent.characters(vstrTagContent)
            End If
            robjXMLContent.endElement("", "", vstrTagName)
            robjAtrs.clear()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "KB_Developer::frmSelPrjTypetoAdd-GenerateXMLTag")
        End Try
    End Sub

    ''' <summary>
    ''' Reports a file name to the late-bound callback's FileIndexed method, when a callback was
    ''' given, and to evts.evtSearchStatus. Error 91, an unset object reference such as a Nothing
    ''' evts, is stepped over. Any other error, for example one from the callback, is raised again
    ''' with this method as its source.
    ''' </summary>
    Private Sub FileProcessed(ByVal strFileName As String)
        On Error GoTo L0

        If Not (mobjCallback Is Nothing) Then
            mobjCallback.FileIndexed(strFileName)
        End If

        evts.evtSearchStatus(strFileName)
        Exit Sub

L0:
        If (Err.Number = 91) Then
            Resume Next
        End If
        Err.Raise(Err.Number, "clsWordRetriever::FileProcessed()", "mobjCallback.FileIndexed not implemented")
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Name:     S U B     mstrCheckSpecialCharecters.
    '' Purpose: replaces the XML special characters in the text..
    '' ARGUMENTS:
    ''          Passed in
    ''           String   -- the text to check.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function mstrCheckSpecialCharecters(ByVal vstrCurWord As String) As String
        Try

            ' Question marks are dropped rather than escaped.
            If InStr(vstrCurWord, "?") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, "?", "")
            End If
            ' "&" is escaped first so the entities added below are not escaped a second time.
            ' Example: "R&D <2>" becomes "R&amp;D &lt;2&gt;". Both the straight and the curly
            ' apostrophe become "&apos;".
            If InStr(vstrCurWord, "&") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, "&", "&amp;")
            End If
            If InStr(vstrCurWord, "<") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, "<", "&lt;")
            End If

            If InStr(vstrCurWord, ">") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, ">", "&gt;")
            End If
            If InStr(vstrCurWord, Chr(34)) <> 0 Then
                vstrCurWord = Replace(vstrCurWord, Chr(34), "&quot;")
            End If
            If InStr(vstrCurWord, "'") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, "'", "&apos;")
            End If
            If InStr(vstrCurWord, "’") <> 0 Then
                vstrCurWord = Replace(vstrCurWord, "’", "&apos;")
            End If
            mstrCheckSpecialCharecters = vstrCurWord
        Catch objexc As Exception
            MsgBox("Error Description :" & objexc.Message, MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Reports Word as available when a Word application can be created over COM and quit; any
    ''' exception means False. Each call starts and quits a separate Word instance.
    ''' </summary>
    Public Function bCheckifwordInstalled() As Boolean
        Dim wApp As Word.Application
        Try
            bCheckifwordInstalled = False
            wApp = New Word.Application
            wApp.Quit(SaveChanges:=False)
            bCheckifwordInstalled = True
        Catch exp As Exception

            bCheckifwordInstalled = False
        End Try
    End Function


    ''' <summary>
    ''' Returns the trimmed delimiter items of the given language followed by those of GENERAL, read
    ''' from ITEMS/&lt;lang&gt;/DELIMITER/Item and ITEMS/GENERAL/DELIMITER/Item. Example: two
    ''' language items and three general ones give five entries, the general ones at 2 to 4. A file
    ''' that cannot be loaded returns Nothing. An empty language ID makes the first path
    ''' ITEMS//DELIMITER/Item, which selects the items of every language, GENERAL included.
    ''' </summary>
    Private Function GetDelimiters(ByVal strFilePath As String, Optional ByVal strLangID As String = "GENERAL") As String()

        Try

            Dim strarrDelimiter() As String
            Dim lintOldCount, lintCount As Integer
            Dim xmlDoc As Xml.XmlDocument
            Dim nodeOutline As Xml.XmlNodeList
            Dim node As Xml.XmlNode

            xmlDoc = New Xml.XmlDocument
            xmlDoc.Load(strFilePath)

            If Not xmlDoc Is Nothing Then

                Try
                    'get delimiter based on langugae cde
                    nodeOutline = xmlDoc.SelectNodes("ITEMS/" & strLangID & "/DELIMITER/Item")

                    If Not nodeOutline Is Nothing Then

                        ' With no matching items the array gets bound -1, an empty array, so the
                        ' GENERAL items start at index 0.
                        ReDim strarrDelimiter(nodeOutline.Count - 1)

                        For lintOldCount = 0 To nodeOutline.Count - 1
                            strarrDelimiter(lintOldCount) = Trim(nodeOutline(lintOldCount).InnerText)
                        Next

                        nodeOutline = Nothing

                    End If

                Catch ex As Exception

                    'Do nothing

                End Try

                ' Get the delimiter list for general language

                nodeOutline = xmlDoc.SelectNodes("ITEMS/GENERAL/DELIMITER/Item")

                ReDim Preserve strarrDelimiter(strarrDelimiter.Length + nodeOutline.Count - 1)
                ' After the first loop lintOldCount equals the number of language items, which is
                ' where the GENERAL items start.
                lintCount = lintOldCount
                For lintOldCount = 0 To nodeOutline.Count - 1
                    strarrDelimiter(lintCount) = Trim(nodeOutline(lintOldCount).InnerText)
                    lintCount = lintCount + 1
                Next

            End If

            Return strarrDelimiter


        Catch ex As Exception
            'Do nothing
        End Try

    End Function

    ''' <summary>
    ''' True when an entry equals the character according to StrComp. A Nothing list raises on
    ''' Length, and the Catch leaves False.
    ''' </summary>
    Private Function CheckDelimiter(ByVal strArrray() As String, ByVal strDelimiter As String) As Boolean
        Try
            Dim i As Integer
            CheckDelimiter = False
            For i = 0 To strArrray.Length - 1
                If StrComp(strArrray(i), strDelimiter) = 0 Then
                    CheckDelimiter = True
                    Exit For
                End If
            Next


        Catch ex As Exception
        End Try
        Return CheckDelimiter
    End Function

    ''' <summary>
    ''' Splits text into words with Word's own word breaking. The text is saved as UTF-16 to the
    ''' given path and opened read-only in a hidden Word instance, and each non-blank word range is
    ''' trimmed and stored. The array is sized to Words.Count plus one, and unused slots stay
    ''' Nothing, which the caller skips. If Word fails, the array holds what was filled so far; if
    ''' saving fails, Nothing is returned.
    ''' </summary>
    Private Function GetWords(ByVal strText As String, ByVal strFileName As String) As String()


        Dim strarrWords() As String
        Dim sw As System.IO.StreamWriter
        Dim lwApp As Word.Application
        Dim lwDoc As Word.Document
        Dim lwRange As Word.Range
        Dim lerrFile As Boolean
        ReDim strarrWords(0)

        Try


            ' The file is overwritten on each call, and its content is plain UTF-16 text whatever
            ' its extension.
            sw = New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.Unicode)
            sw.Write(strText)
            sw.Close()


            If (System.IO.File.Exists(strFileName) = True) Then

                'load the new document to get the valid words
                Dim i As Long
                Try
                    lwApp = New Word.Application
                    lwApp.Visible = False

                    lwDoc = lwApp.Documents.Open(strFileName, , True)

                    i = 0
                    ' ReDim to Count gives Count + 1 slots, one more than there are word ranges.
                    ReDim strarrWords(lwDoc.Words.Count)
                    For Each lwRange In lwDoc.Words

                        If Trim(lwRange.Text) <> vbNullString Then
                            strarrWords(i) = Trim(lwRange.Text)
                            i = i + 1
                        End If

                    Next
                    lwDoc.Close()
                    lwApp.Quit(False)

                Catch ex As Exception
                    If Not lwDoc Is Nothing Then lwDoc.Close()
                    lwApp.Quit(False)
                    MsgBox(ex.Message & " : " & "GetWords :: KB_WordRetriever")
                End Try

            End If
            Return strarrWords

        Catch ex As Exception
            MsgBox("GetWords::KB_WordRetriever" & " - " & ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Sets the module-wide gstrLangID, using ENU for blank input or on error. The code here takes
    ''' the English path for ENU or a blank ID: space splitting, ASCII filtering and per-letter
    ''' folders. Any other ID sends text through GetWords.
    ''' </summary>
    Public Sub SetLangID(ByVal strLangID As String)
        Try
            If Trim(strLangID) <> vbNullString Then
                gstrLangID = strLangID
            Else
                gstrLangID = "ENU"
            End If
        Catch ex As Exception
            gstrLangID = "ENU"
        End Try
    End Sub

End Class
