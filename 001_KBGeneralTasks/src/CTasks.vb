' Gathers text and file helpers: it escapes and unescapes XML entities and decimal character
' references, checks names for forbidden characters, and merges incoming selection XML into a
' local copy or removes entries from it. It also transforms an XML file through the stylesheet
' named in its processing instruction. ReplaceSpecCharToXMLChar encodes. ReplaceXMLCharToSpecChar
' decodes and relies on ReplaceHTMCharToValidChar and FindIntegerLength for numeric references.
' KBSelectionMerge and UnMergeKBSelection read and rewrite the file located by
' GetKBSelectionFilePath. checkKBSelectionExists builds its path from the registry server through
' AppendBackSlash and shows TACHelpInformation text when the file is absent. Errors are handled
' inside each method: some show a message box, some return quietly, and some re-raise with a
' source label.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility
Imports MSXML2
Imports KB_Utilities

Public Class CTasks

#Region "Declarations--CTasks.vb"
    ''' <summary>
    ''' Only the error handlers write this buffer, as 'number: description' built just before a
    ''' message box. No method reads a value another one left here.
    ''' </summary>
    Private mstrMsg As String '-- used to display error messages
    ''' <summary>
    ''' Reserved inside text as a slot separator. checkXMLCharacters rejects any name that contains
    ''' it, and mstrCheckSpecialCharecters turns each occurrence into a single space.
    ''' </summary>
    Public Const mSTRDELIMIT As String = "@kb@" '-- used in order to support slot delimit
    ''' <summary>
    ''' Prefix of each message checkXMLCharacters shows; the offending character follows in
    ''' brackets.
    ''' </summary>
    Public Const mINVALIDCHARACTER As String = "Invalid Character"
    Private Const strDateSeparator As String = "/"
    Private objWebParent As cWebInfo

#End Region 'Declarations--CTasks.vb

    '****************************************************************************************
    Public Sub ZipFiles(ByVal vstrZipPath As String, ByVal vstrZipName As String)
        '****************************************************************************************
        On Error GoTo L0
        ' The packager component does all the zipping. Any failure, including creating the
        ' component, goes to L0 and is only shown to the user; the caller gets no result to check.
        Dim objCKBPakager As New KB_ZipComponentRCW.CKBPakager
        objCKBPakager.ZipFiles(vstrZipPath, vstrZipName)
        Exit Sub
L0:
        mstrMsg = CStr(Err.Number)
        mstrMsg = mstrMsg & ": " & Err.Description
        MsgBox(mstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "KB_GeneralTasks::CTasks-ZipFiles")
    End Sub
    '****************************************************************************************
    Public Function CopyFiles(ByVal vintMode As Short, Optional ByVal vintLevel As Short = 0, Optional ByVal vstrSourceFile As String = Nothing, Optional ByVal vstrDesPath As String = Nothing) As Boolean
        '****************************************************************************************
        On Error GoTo L0
        Dim objClsFileCopy As New KB_FileCopy.clsFileCopy
        ' Set before the call so that an error jumping to L0 leaves the function returning False
        ' after the message box.
        CopyFiles = False
        ' Mode, level, source and destination pass through unchanged; the copy component decides
        ' what they mean.
        CopyFiles = objClsFileCopy.mbCopyFiles(vintMode, vintLevel, vstrSourceFile, vstrDesPath)
        Exit Function
L0:
        mstrMsg = CStr(Err.Number)
        mstrMsg = mstrMsg & ": " & Err.Description
        MsgBox(mstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "KB_GeneralTasks::CTasks-CopyFiles")
    End Function
    '****************************************************************************************
    Public Function ReplaceXMLCharToSpecChar(ByVal vstrCurWord As String) As String
        '****************************************************************************************
        'Purpose:       This function replace the xml characters to special charecters (&,',",<,>)
        'Return Value:  Special Charecters + Other string
        'Date:          August 2005
        '****************************************************************************************
        On Error GoTo L0
        ' The double-escaped form is handled first, so '&amp;amp;' collapses to a single '&'.
        ' '&amp;' is decoded after the other entities, so '&amp;lt;' ends as the text '&lt;'
        ' that was escaped, not as '<'.
        If InStr(vstrCurWord, "&amp;amp;") Then
            vstrCurWord = Replace(vstrCurWord, "&amp;amp;", "&")
        End If
        ' Each Replace is guarded by InStr, so a string without the entity is not rebuilt; the
        ' result would be the same without the guard.
        If InStr(vstrCurWord, "&lt;") Then
            vstrCurWord = Replace(vstrCurWord, "&lt;", "<")
        End If
        If InStr(vstrCurWord, "&gt;") Then
            vstrCurWord = Replace(vstrCurWord, "&gt;", ">")
        End If
        If InStr(vstrCurWord, "&quot;") Then
            vstrCurWord = Replace(vstrCurWord, "&quot;", Chr(34))
        End If
        ' '&quote;' is accepted as an extra spelling of the double quote.
        If InStr(vstrCurWord, "&quote;") Then
            vstrCurWord = Replace(vstrCurWord, "&quote;", Chr(34))
        End If
        If InStr(vstrCurWord, "&apos;") Then
            vstrCurWord = Replace(vstrCurWord, "&apos;", Chr(39))
        End If
        If InStr(vstrCurWord, "&amp;") Then
            vstrCurWord = Replace(vstrCurWord, "&amp;", "&")
        End If
        ' Numeric references are decoded last, after '&amp;' has been undone. So '&amp;#233;'
        ' from ReplaceSpecCharToXMLChar becomes '&#233;' and then the character.
        vstrCurWord = ReplaceHTMCharToValidChar(vstrCurWord)
        ReplaceXMLCharToSpecChar = vstrCurWord
        Exit Function
' On error the message is shown and the function returns Nothing, not the partly decoded text.
L0:
        mstrMsg = CStr(Err.Number)
        mstrMsg = mstrMsg & ": " & Err.Description
        MsgBox(mstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "KB_GeneralTasks::CTasks-ReplaceXMLCharToSpecChar")
        Exit Function
    End Function
    '****************************************************************************************
    Public Function ReplaceHTMCharToValidChar(ByVal vstrCurWord As String) As String
        '****************************************************************************************
        'Purpose:       To replace the html character to valid character
        'Date:          21/02/2006
        '****************************************************************************************
        On Error GoTo l0
        Dim vintLen As Short
        Dim vlngAsciValue As Integer
        Dim vlposHTMAmp As Integer
        Dim vstrNewStr As String
        Dim vstrCharVal As String
        Dim vstrActualWord As String
        vstrActualWord = vstrCurWord
        ' InStr gives 0 when there is no '&#', so text without references skips the loop and comes
        ' back unchanged.
        vlposHTMAmp = InStr(vstrCurWord, "&#")
        'find the &# in string
        Do While vlposHTMAmp <> 0
            '---If found 
            'get the integer length
            vintLen = FindIntegerLength(vlposHTMAmp + Len("&#"), vstrCurWord)
            ' A length of 0 means no character FindIntegerLength accepts follows '&#', for example
            ' when the string ends right after it. That text is left as it is and the search moves
            ' on.
            If vintLen <> 0 Then
                'get the integer value
                vlngAsciValue = CInt(Mid(vstrCurWord, vlposHTMAmp + Len("&#"), vintLen))
                ' For '&#65;' the digit count is 2, so five characters are taken: '&', '#',
                ' '6', '5', ';'. When the string ends right after the digits, Mid returns
                ' fewer characters and nothing is trimmed.
                vstrNewStr = Mid$(vstrCurWord, vlposHTMAmp, vintLen + Len(";") + Len("&#"))
                '---check if it ends with semicolon ---
                If Len(vstrNewStr) = (vintLen + Len(";") + Len("&#")) Then
                    ' If the character after the digits is not a semicolon, it is not part of
                    ' the reference and is dropped. '&#65x' is replaced as '&#65', and the x
                    ' stays.
                    If Right$(vstrNewStr, 1) <> ";" Then
                        vstrNewStr = Mid$(vstrNewStr, 1, Len(vstrNewStr) - 1)
                    End If
                End If
                ' Resume Next is switched on only around ChrW. A value ChrW rejects makes this one
                ' reference stay as text instead of ending the whole decode at l0.
                On Error Resume Next
                vstrCharVal = ChrW(vlngAsciValue)
                If Err.Number = 0 Then
                    ' Replace works on the whole string, so every copy of the same reference is
                    ' decoded in one pass; '&#65;x&#65;' becomes 'AxA' at once.
                    vstrNewStr = Replace(vstrCurWord, vstrNewStr, vstrCharVal)
                    vstrCurWord = vstrNewStr
                End If
                On Error GoTo l0
            End If
            ' Searching again from the next character finds a reference written straight
            ' after the decoded one, but skips text that was just produced. '&#38;#65;' becomes
            ' '&#65;', and that new reference is not decoded a second time.
            vlposHTMAmp = InStr(vlposHTMAmp + 1, vstrCurWord, "&#")
        Loop
        ReplaceHTMCharToValidChar = vstrCurWord
        Exit Function
' Reached when CInt overflows on a long run of digits, or on any other error. The text decoded so
' far is returned, with no message.
l0:
        ReplaceHTMCharToValidChar = vstrCurWord
        Exit Function
    End Function
    '****************************************************************************************
    Private Function FindIntegerLength(ByVal vlposStart As String, ByVal vstrCurWord As String) As Short
        '****************************************************************************************
        'Purpose:       To get the integer length
        'Date:          21/02/2006
        '****************************************************************************************
        On Error GoTo l0
        Dim vintlenOfString As Short
        Dim vintAsciValue As Short
        Dim vblnValue As Boolean
        Dim vstrTempVal As String
        Dim vstrIntegerStr As String
        ' The start position arrives as a String, because the caller's Integer is converted under
        ' Option Strict Off. CDbl and CInt turn it back into a number for the bound test and for
        ' Mid.
        vintlenOfString = Len(vstrCurWord)
        vblnValue = True
        Do While vblnValue And CDbl(vlposStart) <= vintlenOfString
            vstrTempVal = Mid$(vstrCurWord, CInt(vlposStart), 1)
            vintAsciValue = Asc(vstrTempVal)
            ' A character counts only when its code lies strictly between the two bounds. The
            ' first other character, or the end of the string, stops the scan.
            If vintAsciValue > gGN_ASC_INT_START And vintAsciValue < gGN_ASC_INT_END Then
                vstrIntegerStr = vstrIntegerStr & vstrTempVal
                vlposStart = CDbl(vlposStart) + 1
            Else
                vblnValue = False
            End If
        Loop
        ' When nothing was collected the function keeps its default of 0, and the caller reads
        ' that as no number present.
        If vstrIntegerStr <> Nothing Then
            FindIntegerLength = Len(vstrIntegerStr)
        End If
        Exit Function
' An error returns the default 0, so the caller leaves the reference undecoded.
l0:
        Exit Function
    End Function
    '****************************************************************************************
    Public Function ReplaceSpecCharToXMLChar(ByVal vstrCurWord As String) As String
        '****************************************************************************************
        'Purpose:       This function will come into effect from Release 2.2
        '               This function replace the special character in text
        '               to xml character to avoid the problem while creating KB
        'Return Value:  XML characters in formated string
        'Date:          April 29, 2005
        '****************************************************************************************
        On Error GoTo L0
        Dim lngCounter As Integer
        Dim asciiValue As Integer
        Dim lngLen As Integer
        Dim lngPos As Integer
        Dim strChar As String
        ' Every character whose code point lies outside 30 to 126 becomes a decimal reference.
        ' Replace rewrites all copies at once, and the inserted text is plain ASCII, so the
        ' scan passes over it unchanged. The length is re-read each pass because the string
        ' grows.
        lngCounter = 1
        '---check for invalid in the xml characters
        Do
            ' An empty input leaves the loop at once and reaches the escape steps with nothing to
            ' change.
            If Len(vstrCurWord) <> 0 Then
                strChar = Mid$(vstrCurWord, lngCounter, 1)
                asciiValue = AscW(strChar)
                If Not (asciiValue > gGN_ASCVALIDCHAR_START And asciiValue < gGN_ASCVALIDCHAR_END) Then
                    ' A tab (Asc 9) becomes '&#9;'. The later '&' step turns this into
                    ' '&amp;#9;'.
                    vstrCurWord = Replace(vstrCurWord, strChar, "&#" & CStr(asciiValue) & ";")
                End If
                ' The bound is tested after the current character is handled, so a one-character
                ' string is examined exactly once.
                If lngCounter >= Len(vstrCurWord) Then Exit Do
                lngCounter = lngCounter + 1
            Else
                Exit Do
            End If
        Loop
        ' Question marks are removed, not escaped, so a '?' never survives a round trip through
        ' ReplaceXMLCharToSpecChar.
        If InStr(vstrCurWord, "?") Then
            vstrCurWord = Replace(vstrCurWord, "?", "")
        End If
        ' '&' is escaped before '<', '>', quotes and apostrophes, so the ampersands those later
        ' steps add are not escaped again: 'a<b' becomes 'a&lt;b', not 'a&amp;lt;b'.
        If InStr(vstrCurWord, "&") Then
            vstrCurWord = Replace(vstrCurWord, "&", "&amp;")
        End If
        If InStr(vstrCurWord, "<") Then
            vstrCurWord = Replace(vstrCurWord, "<", "&lt;")
        End If
        If InStr(vstrCurWord, ">") Then
            vstrCurWord = Replace(vstrCurWord, ">", "&gt;")
        End If
        ' For the text He said "hi" the result is He said &quot;hi&quot;.
        If InStr(vstrCurWord, Chr(34)) Then
            vstrCurWord = Replace(vstrCurWord, Chr(34), "&quot;")
        End If
        If InStr(vstrCurWord, "'") Then
            vstrCurWord = Replace(vstrCurWord, "'", "&apos;")
        End If
        ReplaceSpecCharToXMLChar = vstrCurWord
        Exit Function
L0:
        ' On error the input, with whatever changes were made before the failure, is returned
        ' after the message is shown.
        ReplaceSpecCharToXMLChar = vstrCurWord
        mstrMsg = CStr(Err.Number)
        mstrMsg = mstrMsg & ": " & Err.Description
        MsgBox(mstrMsg, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "KB_GeneralTasks::CTasks-ReplaceSpecCharToXMLChar")
        Exit Function
    End Function
    '**********************************************************************************
    Public Function KBSelectionMerge(ByVal sLocation As String) As Boolean
        '**********************************************************************************
        'Purpose: Merges  two KB selection files
        'Outputs: Success or Failure
        'Date           Modification Reason
        '01-Feb-2005    Initial Creation
        '**********************************************************************************
        On Error GoTo ErrHandler
        Dim oOldXML As MSXML2.DOMDocument40
        Dim oSelectionXML As MSXML2.DOMDocument40
        Dim oOldNode As IXMLDOMNode
        Dim oKBNode As MSXML2.IXMLDOMNode
        Dim oOldNodeList As MSXML2.IXMLDOMNodeList
        Dim oNewNode As MSXML2.IXMLDOMNode
        Dim oDateNode As MSXML2.IXMLDOMNode
        Dim oMergeNode As MSXML2.IXMLDOMNode
        Dim oDateAttribute As MSXML2.IXMLDOMAttribute
        Dim dDateFromOld As Date
        Dim dDate As Date
        Dim sCurFullName As String
        Dim sLocalFullName As String
        Dim sNewFullName As String
        Dim dNewNo As Double
        Dim dCurrentNo As Double
        Dim sTemp As String
        Dim sFreeString As String
        Dim oFSO As Scripting.FileSystemObject
        Dim oContents As CContent
        Dim bExists As Boolean
        Dim oWeb As cWebInfo
        Dim lCount As Long
        ' selectSingleNode returns only the first match, so only the first KB of the incoming file
        ' is ever merged.
        Const ksKB_NAME As String = "KB_Selection_List/KBs/KB/KB_Name"
        Dim oNodeBeforeKB As MSXML2.IXMLDOMNode
        Dim bInsert As Boolean

        sLocalFullName = GetKBSelectionFilePath()
        bExists = False
        oSelectionXML = New MSXML2.DOMDocument40

        ' A file that is missing or fails to parse leaves the result False, with no message.
        If oSelectionXML.load(sLocation) = False Then
            Exit Function
        End If
        oKBNode = oSelectionXML.selectSingleNode("KB_Selection_List/KBs/KB")
        If Not oKBNode Is Nothing Then
            ' The add date comes from the first KB name's AddDate attribute, passed through
            ' CContent.strFormatDate before CDate. Without it, dDate keeps the default Date value.
            oDateNode = oSelectionXML.selectSingleNode("KB_Selection_List/KBs/KB/KB_Name/@AddDate")
            If Not oDateNode Is Nothing Then
                If Len(oDateNode.text) > 0 Then
                    oContents = New CContent
                    dDate = CDate(oContents.strFormatDate(oDateNode.text))
                    oContents = Nothing
                End If
            End If
            oOldXML = New MSXML2.DOMDocument40
            oFSO = New Scripting.FileSystemObject
            oWeb = New cWebInfo
            'check if exists the local copy
            If oWeb.CheckFileExists(sLocalFullName) = False Then
                oFSO.CopyFile(sLocation, sLocalFullName, True)
                bExists = True
                oWeb = Nothing
                KBSelectionMerge = True
                Exit Function
            End If
            'check if exists the KB
            If bExists = False Then
                If oOldXML.load(sLocalFullName) = False Then
                    Exit Function
                End If
                ' The KBs container is where the new KB is inserted; without it nothing is merged
                ' and the result stays False.
                oOldNode = oOldXML.selectSingleNode("KB_Selection_List/KBs")
                If Not oOldNode Is Nothing Then
                    oOldNodeList = oOldXML.selectNodes("KB_Selection_List/KBs/KB/KB_Name")
                    oNewNode = Nothing

                    oMergeNode = oSelectionXML.selectSingleNode(ksKB_NAME)
                    If Not oMergeNode Is Nothing Then
                        sNewFullName = oMergeNode.text
                    End If
                    dNewNo = 0
                    dCurrentNo = 0
                    ' Names containing the fixed prefix, compared case-insensitively, are placed
                    ' by the number that follows the prefix. All other names are placed by add
                    ' date in the branch below.
                    If InStr(1, sNewFullName, "Knowledge Builder Tools", CompareMethod.Text) > 0 Then
                        'Extract version number from the New KB node
                        sFreeString = Trim(Right(sNewFullName, Len(sNewFullName) - Len("Knowledge Builder Tools")))
                        If Len(sFreeString) <> 0 Then
                            dNewNo = CDbl(Trim(Right(sNewFullName, Len(sNewFullName) - Len("Knowledge Builder Tools"))))
                        End If
                        'Enumerate the KBs in the Browser
                        For Each objOldNode As MSXML2.IXMLDOMNode In oOldNodeList
                            If InStr(1, objOldNode.text, "Knowledge Builder Tools", CompareMethod.Text) > 0 Then
                                sCurFullName = objOldNode.text
                                sFreeString = Trim(Right(sCurFullName, Len(sCurFullName) - Len("Knowledge Builder Tools")))
                                If Len(sFreeString) <> 0 Then
                                    dCurrentNo = CDbl(Trim(Right(sCurFullName, Len(sCurFullName) - Len("Knowledge Builder Tools"))))
                                End If
                                ' Each match overwrites the anchor, so the last local entry
                                ' numbered at or above the new one wins. Example: local entries
                                ' 1.0, 2.0, 3.0 in that order and a new 2.0 match at 2.0 and at
                                ' 3.0, so the anchor is the 3.0 entry.
                                If dNewNo <= dCurrentNo Then
                                    oNewNode = objOldNode.parentNode
                                End If
                            End If
                        Next
                        ' The new KB goes straight after the anchor, by being inserted before the
                        ' anchor's next sibling, or at the end when the anchor is last.
                        If Not oNewNode Is Nothing Then
                            If Not oNewNode.nextSibling Is Nothing Then
                                oNewNode = oNewNode.nextSibling
                            Else
                                oNewNode = Nothing
                            End If
                        Else
                            ' When no local entry is numbered at or above the new one, the new KB
                            ' goes before the first KB of the list, whatever its name. On an empty
                            ' list, Item(0) gives Nothing and the KB is appended.
                            If Not oOldNodeList.Item(0) Is Nothing Then
                                oNewNode = oOldNodeList.Item(0).parentNode
                            End If
                        End If
                    Else
                        'check with date
                        For Each objOldNode As MSXML2.IXMLDOMNode In oOldNodeList
                            If InStr(objOldNode.text, "Knowledge Builder Tools") = 0 Then
                                ' The first attribute of each local KB_Name is taken as its date,
                                ' whatever that attribute is called.
                                oDateAttribute = objOldNode.attributes.item(0)
                                If Not oDateAttribute Is Nothing Then
                                    If Len(oDateAttribute.text) > 0 Then
                                        oContents = New CContent
                                        dDateFromOld = CDate(oContents.strFormatDate(oDateAttribute.text))
                                        oContents = Nothing
                                    End If
                                End If
                                If Len(dDate) > 0 And Len(dDateFromOld) > 0 Then
                                    ' The first local entry dated on or before the new one becomes
                                    ' the anchor. Example: local entries dated 10 March then 5
                                    ' March, and a new entry dated 7 March. 10 March fails, 5
                                    ' March matches, so the new KB goes before the 5 March entry.
                                    If dDate >= dDateFromOld Then
                                        oNewNode = objOldNode.parentNode
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If Not oMergeNode Is Nothing Then
                        ' A local KB with the same name stops the merge: nothing is written and
                        ' the result stays False.
                        oMergeNode = oOldXML.selectSingleNode("KB_Selection_List/KBs/KB[KB_Name = '" & sNewFullName & "']")
                        If oMergeNode Is Nothing Then
                            If oNewNode Is Nothing Then
                                ' Without an anchor the KB is appended at the end of the KBs
                                ' container.
                                oOldNode.appendChild(oKBNode)
                            Else
                                oOldNode.insertBefore(oKBNode, oNewNode)
                            End If
                            ' The local file is saved only when a KB was actually inserted.
                            oOldXML.save(sLocalFullName)
                            KBSelectionMerge = True
                        End If
                    End If
                End If
            End If
        End If
        Exit Function
' Any error, such as a failed copy, a CDate or CDbl conversion, or the save, returns False without
' a message.
ErrHandler:
        Exit Function
    End Function
    '****************************************************************************
    Public Function UnMergeKBSelection(ByVal sKBName As String) As Boolean
        '***************************************************************************
        On Error GoTo ErrHandler
        Dim oKBSelection As MSXML2.DOMDocument40
        Dim oKBNode As MSXML2.IXMLDOMNode
        Dim oParentNode As IXMLDOMNode
        Dim sQuery As String
        Dim sLocation As String

        ' Preset so that a failed load, or an error caught by ErrHandler, reports False.
        UnMergeKBSelection = False
        oKBSelection = New MSXML2.DOMDocument40
        sLocation = GetKBSelectionFilePath()
        If oKBSelection.load(sLocation) = False Then
            Exit Function
        End If
        ' Matches a KB whose KB_Name text equals the given name exactly. Only the first such KB is
        ' removed.
        sQuery = "KB_Selection_List/KBs/KB[KB_Name= '" & sKBName & "']"
        oKBNode = oKBSelection.selectSingleNode(sQuery)
        If Not oKBNode Is Nothing Then
            oParentNode = oKBNode.parentNode
            oParentNode.removeChild(oKBNode)
            oKBSelection.save(sLocation)
        End If
        ' True is returned whether or not a matching KB was found; only a load or save failure
        ' gives False.
        UnMergeKBSelection = True
        Exit Function
ErrHandler:
        Exit Function
    End Function

    'This function returns the T.A.C. help information.
    '******************************************************************************
    Public Function TACHelpInformation() As String
        '******************************************************************************
        On Error GoTo ErrHandler
        Dim vstrDefinedServerLoc As String
        Dim vstrInfoToDisplay As String
        Dim oRegObject As KB_Utilities.CRegistry

        ' The server location is read from the registry and quoted in the text, so the user sees
        ' which path could not be reached.
        oRegObject = New CRegistry
        vstrDefinedServerLoc = oRegObject.GetKBServer()
        oRegObject = Nothing
        ' Paragraphs are separated by two line feeds. They cover a server on local disk, on CD-ROM
        ' and over a network, and point to the Server Selection option.
        vstrInfoToDisplay = "The Knowledge Builder was unable to access the defined server." & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "The failed server connection location is: " & vstrDefinedServerLoc & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "In installations where the Knowledge Builder server is on the local computer's hard drive, its path may " & _
                                                    "have been changed or it may have been deleted." & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "In installations where the Knowledge Builder server is on CD-ROM in the local computer, the CD-ROM may have " & _
                                                    "been removed." & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "In installations where the Knowledge Builder server is accessed over a network connection, the network may be " & _
                                                    "experiencing problems or the targeted network computer is no longer available." & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "If an alternative Knowledge Builder server location is available, you may use the Server Selection function " & _
                                                    "(Options tab) to redirect your computer to a known and accessible location." & vbLf & vbLf
        vstrInfoToDisplay = vstrInfoToDisplay & "For further assistance, contact your local support team or the Honeywell Technical Assistance Center."
        TACHelpInformation = vstrInfoToDisplay

        Exit Function
ErrHandler:
        ' Re-raised with this method named as the source and the original number and description
        ' kept, so a caller such as checkKBSelectionExists gets the error back.
        Err.Raise(Err.Number, "KB_GeneralTasks:: CTasks - TACHelpInformation()", Err.Description)
        Exit Function
    End Function
    '******************************************************************************
    '******************************************************************************

    ' This function appends "\" after the path if there is no "\" at the end of
    ' the path.
    '******************************************************************************
    Public Function AppendBackSlash(ByVal sPath As String) As String
        '******************************************************************************
        On Error GoTo ErrHandler
        Dim sSeparator As String
        ' Either slash counts as a separator already there, so 'C:\KB\' and 'docs/' come back
        ' unchanged while 'C:\KB' becomes 'C:\KB\'. An empty path becomes a single backslash.
        If Right(sPath, 1) = "\" Or Right(sPath, 1) = "/" Then
            sSeparator = vbNullString
        Else
            sSeparator = "\"
        End If
        AppendBackSlash = sPath & sSeparator
        Exit Function
ErrHandler:
        Err.Raise(Err.Number, "KB_GeneralTasks:: CTasks-AppendBackSlash()", Err.Description)
        Exit Function
    End Function
    '******************************************************************************
    Public Function checkKBSelectionExists(Optional ByVal blnAlreadyShownMessage As Boolean = False) As Boolean
        '******************************************************************************
        'This function is to check that the KBSelection.xml file is present in the path or not.
        '******************************************************************************
        On Error GoTo ErrHandler
        Dim objRegistry As CRegistry
        Dim objWebInfo As cWebInfo
        Dim sKBSelectionPath As String
        Dim blnExists As Boolean
        Dim vstrInfoToDisplay As String
        blnExists = False
        objRegistry = New CRegistry
        objWebInfo = New cWebInfo
        ' The file is expected under the registry server location at 'Docs\KB_Selection.xml'. The
        ' whole path is trimmed before the existence check.
        sKBSelectionPath = AppendBackSlash(objRegistry.GetKBServer) & "Docs\KB_Selection.xml"
        If objWebInfo.CheckFileExists(Trim(sKBSelectionPath)) = True Then
            blnExists = True
        Else
            ' The help text is shown only when the caller has not shown it already; either way a
            ' missing file returns False.
            If blnAlreadyShownMessage = False Then
                vstrInfoToDisplay = TACHelpInformation()
                MsgBox(vstrInfoToDisplay, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "KB_GeneralTasks:: CTasks-checkKBSelectionExists()")
            End If
            blnExists = False
        End If
        objWebInfo = Nothing
        checkKBSelectionExists = blnExists
        Exit Function
ErrHandler:
        objWebInfo = Nothing
        ' Any error from the registry, the file check or the help text is re-raised with this
        ' method named as its source.
        Err.Raise(Err.Number, "KB_GeneralTasks:: CTasks-checkKBSelectionExists()", Err.Description)
        Exit Function
    End Function
    '*******************************************************************************
    Public Function funReturnBookmark(ByRef rstrTemp As String)
        '*******************************************************************************
        'Purpose:       -It Extracts out Bookmark# if any from the filename
        ' if no bookmark then it Returns Nothing
        'Input Parameters: -FileName as string
        'Output Parameters:        -Bookmark# as string
        'Return Value: Bookmark#
        'Date:          30/04/04
        '*******************************************************************************
        On Error GoTo L0

        Dim vstrFileName As String
        Dim vstrBookmark As String

        vstrFileName = rstrTemp
        ' InStrRev finds the dot of the extension, and adding the extension length minus one
        ' equals the string length only when the name ends there. For 'a.htm' the dot is at 2 and
        ' 2 + 3 = 5 = Len, so no bookmark is looked for.
        If InStrRev(LCase(vstrFileName), ".html") + 4 = Len(vstrFileName) Then
            funReturnBookmark = Nothing
            Exit Function
        ElseIf InStrRev(LCase(vstrFileName), ".htm") + 3 = Len(vstrFileName) Then
            funReturnBookmark = Nothing
            Exit Function
        ElseIf InStrRev(LCase(vstrFileName), ".xml") + 3 = Len(vstrFileName) Then
            funReturnBookmark = Nothing
            Exit Function
        ElseIf InStrRev(LCase(vstrFileName), ".pdf") + 3 = Len(vstrFileName) Then
            funReturnBookmark = Nothing
            Exit Function
        End If

        ' Characters move from the end of the local copy to the front of the bookmark until it
        ' starts with '#', so everything from the last '#' on is returned: 'page.asp#sec2' gives
        ' '#sec2'. The caller's string is not shortened.
        If Len(Trim(vstrFileName)) > 0 And InStr(1, vstrFileName, "#") > 0 Then
            While Left(vstrBookmark, 1) <> "#"
                vstrBookmark = Right(vstrFileName, 1) & vstrBookmark
                vstrFileName = Left(vstrFileName, Len(vstrFileName) - 1)
            End While
            funReturnBookmark = vstrBookmark
        Else
            funReturnBookmark = Nothing
        End If
        Exit Function
L0:
        ' gstrMsg is declared outside this class. The function returns Nothing after the message.
        gstrMsg = CStr(Err.Number)
        gstrMsg = gstrMsg & " " & Err.Description
        MsgBox(gstrMsg, MsgBoxStyle.Information, "KB_GeneralTasks::funReturnBookmark")
    End Function
    '****************************************************************************************
    '----FUNCTIONS RELTED TO XML COMPATIBILITY
    Public Sub XMLToHTML(ByVal strSource As String, ByVal strDest As String)
        '****************************************************************************************
        'Purpose:       Transform the XML file to complaint file
        'Date:          29/04/05
        '****************************************************************************************
        Dim oXMLSource As MSXML2.DOMDocument40
        Dim oFileSystemObject As Scripting.FileSystemObject
        Try
            oXMLSource = New MSXML2.DOMDocument40
            oFileSystemObject = New Scripting.FileSystemObject
            oXMLSource.load(strSource)
            ' The stylesheet name is cut out of the serialized document. The code finds the
            ' xml-stylesheet instruction, then 'href' after it, then skips '=' and the opening
            ' quote (+2). It ends one character before the next '?', which drops the closing
            ' quote. This needs href to be the last pseudo-attribute, closed right before '?>':
            ' 'href="view.xsl"?>' gives 'view.xsl'.
            Dim iStart As Short = InStr(oXMLSource.xml, "?xml-stylesheet")
            iStart = InStr(iStart, oXMLSource.xml, "href")
            iStart = InStr(iStart, oXMLSource.xml, "=") + 2
            Dim iEnd As Short = InStr(iStart, oXMLSource.xml, "?") - 1
            Dim strStylesheet As String = Mid(oXMLSource.xml, iStart, iEnd - iStart)
            ' The stylesheet is resolved in the source file's own folder. GetFile raises when
            ' either file is missing, and that error goes to the Catch blocks.
            Dim strXSLTPath As String = oFileSystemObject.GetFile(oFileSystemObject.GetFile(strSource).ParentFolder.Path & "\" & strStylesheet).Path
            '****Translate the XML document using the XSLT style sheet
            TranslateXMLDoc(oXMLSource, strXSLTPath, strDest)
        Catch ioEx As IO.FileNotFoundException
            ' Both Catch blocks re-raise through Err with this method named as the source, so
            ' callers see the original number and description.
            Err.Raise(Err.Number, "KB_GeneralTasks - CTasks::XMLToHTML", Err.Description)
        Catch ex As Exception
            Err.Raise(Err.Number, "KB_GeneralTasks - CTasks::XMLToHTML", Err.Description)
        Finally
            oFileSystemObject = Nothing
        End Try
    End Sub
    '****************************************************************************************
    Private Sub TranslateXMLDoc(ByRef robjXMLSource As MSXML2.DOMDocument40, ByVal strXSLTPath As String, ByVal strDestXMLPath As String)
        '****************************************************************************************
        Dim xslDoc As MSXML2.DOMDocument40
        Dim oXMLDestiny As MSXML2.DOMDocument40
        Dim fso As Scripting.FileSystemObject
        Dim objOutputFile As Scripting.TextStream
        xslDoc = New MSXML2.DOMDocument40
        oXMLDestiny = New MSXML2.DOMDocument40
        fso = New Scripting.FileSystemObject
        Try
            Dim strTranslatedDoc As String
            ' Both flags are set before xslDoc.load, so the stylesheet is validated while it is
            ' parsed.
            robjXMLSource.validateOnParse = True
            xslDoc.validateOnParse = True
            xslDoc.load(strXSLTPath)
            'Transform
            robjXMLSource.transformNodeToObject(xslDoc, oXMLDestiny)
            ' ForWriting with create set to True makes a new file or overwrites the existing one.
            objOutputFile = fso.OpenTextFile(strDestXMLPath, Scripting.IOMode.ForWriting, True)
            objOutputFile.Write(oXMLDestiny.xml)
        Catch ex As Exception
            Err.Raise(Err.Number, "KB_GeneralTasks - CTasks::TranslateXMLDoc", Err.Description)
        Finally
            ' Closed also when Write raises, so the output file is not left open.
            If Not objOutputFile Is Nothing Then objOutputFile.Close()
        End Try
    End Sub
    '****************************************************************************************
    Public Function checkXMLCharacters(ByVal vstrFullName As String) As String
        '****************************************************************************************
        On Error GoTo L0
        Dim vstrReplaceMsg As String
        vstrReplaceMsg = mINVALIDCHARACTER
        ' Every check runs even after one has failed, so 'a/b:c' shows two messages. The result is
        ' Nothing when any check fails; otherwise it is the name unchanged.
        checkXMLCharacters = vstrFullName
        If InStr(vstrFullName, "&") Then
            MsgBox(vstrReplaceMsg & " (&) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "'") Then
            MsgBox(vstrReplaceMsg & " (') ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, Chr(34)) Then
            MsgBox(vstrReplaceMsg & " (" & Chr(34) & ") ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "?") Then
            MsgBox(vstrReplaceMsg & " (?) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "/") Then
            MsgBox(vstrReplaceMsg & " (/) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "\") Then
            MsgBox(vstrReplaceMsg & " (\) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, ":") Then
            MsgBox(vstrReplaceMsg & " (:) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "*") Then
            MsgBox(vstrReplaceMsg & " (*) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "<") Then
            MsgBox(vstrReplaceMsg & " (<) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, ">") Then
            MsgBox(vstrReplaceMsg & " (>) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        If InStr(vstrFullName, "|") Then
            MsgBox(vstrReplaceMsg & " (|) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        ' The delimiter is rejected only as the whole four-character sequence; a lone '@' passes.
        If InStr(vstrFullName, mSTRDELIMIT) Then
            MsgBox(vstrReplaceMsg & " (@kb@) ", vbCritical)
            checkXMLCharacters = Nothing
        End If
        Exit Function
L0:
        gstrMsg = CStr(Err.Number)
        gstrMsg = gstrMsg & ": " & Err.Description
        MsgBox(gstrMsg, MsgBoxStyle.Information, "CTasks.vb::checkXMLCharacters")
        Exit Function
    End Function
    '****************************************************************************************
    Public Function mstrCheckSpecialCharecters(ByVal vstrCurWord As String) As String
        '****************************************************************************************
        'vstrCurWord:   as string
        On Error GoTo L0
        ' The delimiter becomes a space before any escaping. '&' is escaped before the characters
        ' whose escapes contain '&', so nothing is escaped twice. 'Tom’s <kit>?' ends as
        ' 'Tom&apos;s &lt;kit&gt;'.
        If InStr(vstrCurWord, mSTRDELIMIT) Then
            vstrCurWord = Replace(vstrCurWord, mSTRDELIMIT, " ")
        End If
        If InStr(vstrCurWord, "&") Then
            vstrCurWord = Replace(vstrCurWord, "&", "&amp;")
        End If
        If InStr(vstrCurWord, "?") Then
            vstrCurWord = Replace(vstrCurWord, "?", "")
        End If
        If InStr(vstrCurWord, "<") Then
            vstrCurWord = Replace(vstrCurWord, "<", "&lt;")
        End If
        If InStr(vstrCurWord, ">") Then
            vstrCurWord = Replace(vstrCurWord, ">", "&gt;")
        End If
        If InStr(vstrCurWord, Chr(34)) Then
            vstrCurWord = Replace(vstrCurWord, Chr(34), "&quot;")
        End If
        If InStr(vstrCurWord, "'") Then
            vstrCurWord = Replace(vstrCurWord, "'", "&apos;")
        End If
        'Check if Special Character is Right Single Quotation Mark
        If InStr(vstrCurWord, "’") Then
            vstrCurWord = Replace(vstrCurWord, "’", "&apos;")
        End If
        mstrCheckSpecialCharecters = vstrCurWord
        Exit Function
L0:
        ' After the message the function returns Nothing.
        MsgBox("Error(" & CStr(Err.Number) & "):" & Err.Description & " KB_GeneralTasks-CTasks.vb::mstrCheckSpecialCharecters", MsgBoxStyle.Critical)
        Exit Function
    End Function
    '****************************************************************************************
    Public Function mstrReplaceSpecialCharecters(ByVal strCurWord As String) As String
        '****************************************************************************************
        'Purpose:       Replace Speicial characters
        '****************************************************************************************
        On Error GoTo L0
        ' This decodes one level only and leaves numeric references alone, so '&amp;amp;' ends
        ' as '&amp;'. Because '&amp;' is decoded first, '&amp;lt;' ends as '<'.
        If InStr(strCurWord, "&amp;") Then
            strCurWord = Replace(strCurWord, "&amp;", "&")
        End If
        If InStr(strCurWord, "&lt;") Then
            strCurWord = Replace(strCurWord, "&lt;", "<")
        End If
        If InStr(strCurWord, "&gt;") Then
            strCurWord = Replace(strCurWord, "&gt;", ">")
        End If
        If InStr(strCurWord, "&quot;") Then
            strCurWord = Replace(strCurWord, "&quot;", Chr(34))
        End If
        If InStr(strCurWord, "&quote;") Then
            strCurWord = Replace(strCurWord, "&quote;", Chr(34))
        End If
        If InStr(strCurWord, "&apos;") Then
            strCurWord = Replace(strCurWord, "&apos;", Chr(39))
        End If
        ' Unlike ReplaceXMLCharToSpecChar, no '&#' references are decoded, so '&#233;' stays as
        ' written.
        mstrReplaceSpecialCharecters = strCurWord
        Exit Function
L0:
        ' After the message the function returns Nothing.
        MsgBox("Error(" & CStr(Err.Number) & "):" & Err.Description & " KB_GeneralTasks-CTasks.vb::mstrReplaceSpecialCharecters", MsgBoxStyle.Critical)
        Exit Function
    End Function
    '****************************************************************************************
    Public Function CheckReplacedXMLCharacters(ByVal vstrCurWord As String, ByVal vstrConstName As String) As Boolean
        '****************************************************************************************
        On Error GoTo L0
        'cCreateXML special char
        If InStr(vstrCurWord, "&amp;") Then
            ' The checks stop at the first entity found, so at most one message is shown.
            ' vstrConstName appears only in that message.
            MsgBox("&amp; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        If InStr(vstrCurWord, "&lt;") Then
            MsgBox("&lt; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        If InStr(vstrCurWord, "&gt;") Then
            MsgBox("&gt; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        If InStr(vstrCurWord, "&quot;") Then
            MsgBox("&quot; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        If InStr(vstrCurWord, "&quote;") Then
            MsgBox("&quote; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        If InStr(vstrCurWord, "&apos;") Then
            MsgBox("&apos; can not be used for " & vstrConstName, MsgBoxStyle.Critical)
            CheckReplacedXMLCharacters = False
            Exit Function
        End If
        ' Reached only when none of the six entity spellings is present.
        CheckReplacedXMLCharacters = True
        Exit Function
L0:
        ' After the message the function returns its default of False.
        MsgBox("Error(" & CStr(Err.Number) & "):" & Err.Description & " KB_GeneralTasks-CTasks.vb::mstrReplacedXMLCharacters", MsgBoxStyle.Critical)
        Exit Function
    End Function
    '****************************************************************************************

End Class
