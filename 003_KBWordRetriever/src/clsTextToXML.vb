' Converts the text files in each subfolder of a path into per-file XML search lists and builds
' one master keyword list beside them. mConvTextToXML reads each text file and passes its content
' to mgenerateXML. mgenerateXML sorts the entries, groups them by word and by file, and writes
' that file's XML. It also appends each word to a temporary list through the shared
' mobjTSMasterWrite stream. After all folders, the temporary list is deduplicated, sorted and
' written as Keyword elements of KB_Master.XML, with mQuickSort, mlPartition and mbobbleSort doing
' the sorting in a mode chosen by mbComp.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class clsTextToXML
		
	''' <summary>
	''' False while files are converted, so sorts compare case-sensitively; it is set True before
	''' the master list is sorted, which makes that sort ignore case.
	''' </summary>
	Dim mbComp As Boolean
	''' <summary>
	''' Temporary master list; mConvTextToXML opens it before any call to mgenerateXML, which writes
	''' one line per word into it.
	''' </summary>
	Private mobjTSMasterWrite As Scripting.TextStream
	Private mobjXMLContent As MSXML2.IVBSAXContentHandler
	Private mobjXMLWriter As MSXML2.MXXMLWriter40
	''' <summary>
	''' Incremented once per word per file by mgenerateXML and written as the t_words attribute of
	''' the master root.
	''' </summary>
	Private mlWordCount As Integer
	
	''' <summary>
	''' Expects vstrPath to end with a path separator; when the global gbSearchStop is set during
	''' the scan, no master keywords are written.
	''' </summary>
	Public Sub mConvTextToXML(ByVal vstrPath As String)
		On Error GoTo ErrHandler
		
		Dim strFileContent As String
		Dim strDirectories() As String
		
		' Subfolders are listed before the trailing character is removed; only files inside these
		' subfolders are read, not files directly in vstrPath.
		strDirectories = System.IO.Directory.GetDirectories(vstrPath)
		
		' Drops the last character, the trailing separator: "C:\kb\" becomes "C:\kb", so file
		' names below can be appended after "\".
		vstrPath = Mid(vstrPath, 1, Len(vstrPath) - 1)
		
		mobjXMLWriter = New MSXML2.MXXMLWriter40Class
		mobjXMLContent = CType(mobjXMLWriter, MSXML2.IVBSAXContentHandler)
		
		Dim i As Integer
		Dim lCount As Integer
		Dim strArr() As String
		Dim attributes As MSXML2.SAXAttributes40
		Dim objFile As Scripting.File
		Dim strTitle As String
		Dim strFolder As String
		Dim objFolder As Scripting.Folder
		Dim objInsideFolder As Scripting.Folder
		
		Dim objFSO As New Scripting.FileSystemObject
		
		attributes = New MSXML2.SAXAttributes40Class
		
		objFolder = objFSO.GetFolder(vstrPath)
		
		' English or unset language writes the temporary list in the default code page, any other
		' language in Unicode; the read-back below makes the same choice.
		If gstrLangID = "ENU" Or Trim(gstrLangID) = vbNullString Then
			mobjTSMasterWrite = objFSO.OpenTextFile(vstrPath & "\KB_Master_Temp.XML", Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateUseDefault)
		Else
			mobjTSMasterWrite = objFSO.OpenTextFile(vstrPath & "\KB_Master_Temp.XML", Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateTrue)
		End If
		Dim objTSMaster As Scripting.TextStream
		
		' The final master file is always Unicode, matching the utf-16 declaration written into
		' it.
		objTSMaster = objFSO.OpenTextFile(vstrPath & "\KB_Master.XML", Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateTrue)
		
		mobjXMLWriter.indent = True
		mobjXMLWriter.omitXMLDeclaration = True
		
		mobjXMLContent.startDocument()
		
		For	Each  strFolder In  strDirectories
			' From here on, On Error Resume Next stays in force, so a failing statement is skipped
			' instead of reaching ErrHandler. Err is checked after GetFolder and after each read.
			On Error Resume Next
			Err.Clear()
			objInsideFolder = objFSO.GetFolder(strFolder)
			If Err.Number = 0 Then
				lCount = 0
				For	Each  objFile In  objInsideFolder.Files
					' Lets the user interface run so a Stop request can set gbSearchStop; Exit For
					' leaves only this folder, and each later folder stops at its first file.
					System.Windows.Forms.Application.DoEvents()
					If gbSearchStop = True Then
						Exit For
					End If
					
					' File.Type is the system's description of the file type, matched without
					' regard to case on TEXT or TXT.
					If InStr(UCase(objFile.Type), "TEXT") <> 0 Or InStr(UCase(objFile.Type), "TXT") <> 0 Then
						Dim objSource As Scripting.TextStream
						
						Err.Clear()
						objSource = objFSO.OpenTextFile(objFile.Path, Scripting.IOMode.ForReading, True, Scripting.Tristate.TristateUseDefault)
						' strFileContent is emptied after every file, so it holds only this file's
						' content when passed on.
						strFileContent = strFileContent & objSource.ReadAll
						objSource.Close()
						
						' A source that could not be read is not converted, and one whose XML was
						' not written is kept.
						If Err.Number = 0 AndAlso mgenerateXML(strFileContent, objFile.Path) AndAlso gbDynHelp = False Then
							objFSO.DeleteFile(objFile.Path, False)
						End If
						
						strFileContent = vbNullString
						lCount = lCount + 1
					End If
				Next 
			End If
		Next 
		If gbSearchStop = False Then
			' The temporary list must be closed here before it is reopened for reading below.
			mobjTSMasterWrite.Write(mobjXMLWriter.output())
			mobjTSMasterWrite.Close()
			mbComp = True
			objTSMaster.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-16" & Chr(34) & "?>")
			objTSMaster.WriteLine("<!-- Northwind Automation, Control Systems")
			objTSMaster.WriteLine("    Product Engineering - Engineering Tools")
			objTSMaster.WriteLine("    PST Knowledge Builder Search Data File ")
			objTSMaster.WriteLine("    " & Today())
			objTSMaster.WriteLine("    Version 0.1 ")
			objTSMaster.WriteLine("    Information " & "'" & "kbsupport@northwind.example" & "' -->")
			objTSMaster.WriteLine("<KeyWords " & "t_words=" & Chr(34) & mlWordCount & Chr(34) & ">")
			Dim objTSMasterRead As Scripting.TextStream
			
			' Read back in the encoding it was written in.
			mobjTSMasterWrite = objFSO.OpenTextFile(vstrPath & "\KB_Master_Temp.XML", Scripting.IOMode.ForReading, True, If(gstrLangID = "ENU" Or Trim(gstrLangID) = vbNullString, Scripting.Tristate.TristateUseDefault, Scripting.Tristate.TristateTrue))
			' Each line is a whole "$##$word$##$" entry, so the delimiters make InStr match entire
			' entries; the compare ignores case, so "Valve" seen after "valve" is dropped and the
			' first spelling is kept.
			Do While mobjTSMasterWrite.AtEndOfStream <> True
				Dim strThisWord As String
				strThisWord = mobjTSMasterWrite.ReadLine
				If InStr(1, strFileContent, strThisWord, CompareMethod.Text) = 0 Then
					strFileContent = strFileContent & strThisWord
				Else
					
				End If
			Loop 
			
			' Splitting on "$##$" leaves empty pieces between adjacent delimiters; the check below
			' skips them.
			strArr = marrsortFileContent(strFileContent)
			For i = 0 To UBound(strArr)
				If strArr(i) <> vbNullString Then
					objTSMaster.WriteLine("<Keyword " & "word=" & Chr(34) & mstrCheckSpecialCharecters((strArr(i))) & Chr(34) & "/" & ">")
				End If
			Next 
			objTSMaster.WriteLine("</KeyWords>")
		End If
		' Also after a Stop, so that both streams are closed and the temporary list goes.
		objTSMaster.Close()
		mobjTSMasterWrite.Close()
		objFSO.DeleteFile(vstrPath & "\KB_Master_Temp.XML", False)
		objFSO = Nothing
		mobjXMLContent = Nothing
		mobjXMLWriter = Nothing
		
		mobjTSMasterWrite = Nothing
		Exit Sub
' Only errors raised before the folder loop arrive here, since Resume Next stays in force after
' it.
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mConvTextToXML", MsgBoxStyle.Critical)
	End Sub
	
	''' <summary>
	''' Writes the XML search list for one source file and returns True once it is written; rstrText
	''' holds "$##$"-separated entries.
	''' </summary>
	Private Function mgenerateXML(ByRef rstrText As String, ByVal vstrFilePath As String) As Boolean
		On Error GoTo ErrHandler
		
		Dim objFSO As New Scripting.FileSystemObject
		
		Dim i As Integer
		Dim objSAXAttri As MSXML2.SAXAttributes40
		Dim stroptions() As String
		Dim strArr() As String
		Dim strTitle As String
		Dim strFileType As String
		Dim StrFrontHead As String
		Dim lPosition As Integer
		Dim lFilesCount As Integer
		Dim lWordCount As Integer
		
		objSAXAttri = New MSXML2.SAXAttributes40Class
		
		Dim objXMLFile As Scripting.TextStream
		Dim objXMLContent As MSXML2.IVBSAXContentHandler
		
		Dim objXMLWriter As New MSXML2.MXXMLWriter40Class
		
		' UCase applies to the file name and its extension becomes ".xml": "c:\kb\a\notes.txt"
		' becomes "c:\kb\a\NOTES.xml", so the XML never replaces its source.
		vstrFilePath = Left(vstrFilePath, Len(vstrFilePath) - Len(IO.Path.GetFileName(vstrFilePath))) & IO.Path.ChangeExtension(UCase(IO.Path.GetFileName(vstrFilePath)), ".xml")
		
		' Unicode file to match the utf-16 declaration written by hand, since the writer omits its
		' own.
		objXMLFile = objFSO.OpenTextFile(vstrFilePath, Scripting.IOMode.ForWriting, True, Scripting.Tristate.TristateTrue)
		
		objXMLContent = CType(objXMLWriter, MSXML2.IVBSAXContentHandler)
		
		objXMLWriter.omitXMLDeclaration = True
		
		objXMLWriter.indent = True
		objXMLFile.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-16" & Chr(34) & "?>")
		
		objXMLContent.startDocument()
		
		' The comments are emitted before the SearchList root element.
		Call maddComment(objXMLContent)
		
		objXMLContent.startElement("", "", "SearchList", objSAXAttri)
		strArr = marrsortFileContent(rstrText)
		i = 0
		Do While i <= UBound(strArr)
			System.Windows.Forms.Application.DoEvents()
			' Entries without "%%", such as the empty pieces of the split, are skipped one at a
			' time.
			If Trim(strArr(i)) <> vbNullString And InStr(strArr(i), "%%") <> 0 Then
				
				stroptions = Split(strArr(i), "%%")
				
				' Part before "%%" is the word; part after it, without "File:", is the title.
				StrFrontHead = stroptions(0)
				strTitle = Trim(Replace(stroptions(1), "File:", ""))
				
				' Sorting placed all entries for a word next to each other; this counts that run
				' starting at i.
				lWordCount = mlCountSimilarWords(strArr, i, StrFrontHead)
				mlWordCount = mlWordCount + 1
				' Raw word, wrapped in delimiters so the master pass can split and compare whole
				' entries; escaping happens only when the master is written.
				mobjTSMasterWrite.WriteLine("$##$" & StrFrontHead & "$##$")
				StrFrontHead = mstrCheckSpecialCharecters((StrFrontHead))
				objSAXAttri.clear()
				objSAXAttri.addAttribute("", "", "word", "", StrFrontHead)
				' t_hits on SrchItem counts every entry of this word in the file, across all
				' titles.
				objSAXAttri.addAttribute("", "", "t_hits", "", lWordCount)
				
				objXMLContent.startElement("", "", "SrchItem", objSAXAttri)
				' Each pass handles one run of identical entries, that is the same word in the
				' same title, and emits one ItemNode whose t_hits is the run's length. Example:
				' two "valve%%File:a.txt" entries then one "valve%%File:b.doc" give lWordCount 3,
				' then nodes with hits 2 and 1, ending at 0.
				Do While lWordCount > 0
					
					stroptions = Split(strArr(i), "%%")
					strTitle = Trim(Replace(stroptions(1), "File:", ""))
					
					lFilesCount = mlCountSimilarFile(strArr, i, StrFrontHead)
					
					' Type is the text after the last dot: "a.txt" gives position 2 and type
					' "txt"; a title without a dot gives position 0 and the whole title.
					lPosition = InStrRev(strTitle, ".")
					strFileType = VB.Mid(strTitle, lPosition + 1, Len(strTitle) - lPosition)
					
					objSAXAttri.clear()
					objSAXAttri.addAttribute("", "", "type", "", strFileType)
					objSAXAttri.addAttribute("", "", "t_hits", "", lFilesCount)
					
					mGenerateXMLTag(objXMLContent, objSAXAttri, "ItemNode", strTitle)
					
					lWordCount = lWordCount - lFilesCount
					
					' Moves i past the run, so the outer loop resumes at the next word once
					' lWordCount reaches 0.
					i = i + lFilesCount
				Loop 
				objXMLContent.endElement("", "", "SrchItem")
			Else
				i = i + 1
			End If
		Loop 
		objXMLContent.endElement("", "", "SearchList")
		
		objXMLFile.Write(objXMLWriter.output())
		
		objXMLFile.Close()
		
		' False (after the message) when the XML could not be written.
		mgenerateXML = True
		Exit Function
ErrHandler: 
		If Not objXMLFile Is Nothing Then objXMLFile.Close()
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mGenerateXML", MsgBoxStyle.Critical)
	End Function
	
	''' <summary>
	''' Counts consecutive entries from vlCount that equal the entry at vlCount, compared exactly;
	''' vstrWord is overwritten, so its passed value is not used. The count is at least 1 when that
	''' entry has no surrounding spaces.
	''' </summary>
	Private Function mlCountSimilarFile(ByRef rarrsWords() As String, ByVal vlCount As Integer, ByVal vstrWord As String) As Integer
		On Error GoTo ErrHandler
		Dim i As Integer
		
		Dim lCount As Integer
		
		vstrWord = rarrsWords(vlCount)
		
		For i = vlCount To UBound(rarrsWords)
			If StrComp(rarrsWords(i), Trim(vstrWord)) = 0 Then
				lCount = lCount + 1
			Else
				Exit For
			End If
		Next 
		
		mlCountSimilarFile = lCount
		
		Exit Function
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mlCountSimilarFile", MsgBoxStyle.Critical)
	End Function
	
	''' <summary>
	''' Counts consecutive entries from vlCount that contain vstrWord followed by "%%", stopping at
	''' the first that does not; it relies on the sort having put such entries side by side.
	''' </summary>
	Private Function mlCountSimilarWords(ByRef rarrsWords() As String, ByVal vlCount As Integer, ByVal vstrWord As String) As Integer
		On Error GoTo ErrHandler
		Dim i As Integer
		
		Dim lCount As Integer
		
		For i = vlCount To UBound(rarrsWords)
			If InStr(1, rarrsWords(i), vstrWord & "%%") <> 0 Then
				lCount = lCount + 1
			Else
				Exit For
			End If
		Next 
		
		mlCountSimilarWords = lCount
		
		Exit Function
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mlCountSimilarWords", MsgBoxStyle.Critical)
	End Function
	
	''' <summary>
	''' Splits rstrText on "$##$", sorts all the pieces in place and returns a copy of the sorted
	''' array.
	''' </summary>
	Private Function marrsortFileContent(ByRef rstrText As String) As String()
		On Error GoTo ErrHandler
		
		Dim i As Integer
		
		Dim strText() As String
		
		strText = Split(rstrText, "$##$")
		Call mQuickSort(strText, 0, UBound(strText))
		marrsortFileContent = VB6.CopyArray(strText)
		
		Exit Function
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::marrSortFileContent", MsgBoxStyle.Critical)
	End Function
	
	''' <summary>
	''' Repeats passes over the range, swapping neighbours that are out of order, until a pass makes
	''' no swap; StrComp returns 1 when the left string sorts after the right.
	''' </summary>
	Private Sub mbobbleSort(ByRef rarrsWords() As String, ByVal vllBound As Integer, ByVal vlUBound As Integer)
		On Error GoTo ErrHandler
		
		Dim fSwitched As Boolean
		Dim i As Integer
		
		Dim vbComp As Short
		
		Dim strhelp As String
		
		' Binary comparison is case-sensitive; text comparison ignores case.
		If Not mbComp Then vbComp = CompareMethod.Binary Else vbComp = CompareMethod.Text
		Do Until fSwitched = True
			fSwitched = True
			For i = vllBound To vlUBound - 1
				If StrComp(rarrsWords(i), rarrsWords(i + 1), vbComp) = 1 Then
					strhelp = rarrsWords(i + 1)
					rarrsWords(i + 1) = rarrsWords(i)
					rarrsWords(i) = strhelp
					fSwitched = False
				End If
			Next 
		Loop 
		
		Exit Sub
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mbobbleSort", MsgBoxStyle.Critical)
	End Sub
	
	''' <summary>
	''' Partitions the range around its middle element and returns the index where that element ends
	''' up.
	''' </summary>
	Private Function mlPartition(ByRef rarrsWords() As String, ByVal vllBound As Integer, ByVal vlUBound As Integer) As Integer
		On Error GoTo ErrHandler
		
		Dim vbCompResult0 As Short
		Dim vbComp As Short
		Dim lIndexLeft As Integer
		Dim lIndexRight As Integer
		Dim lMiddle As Integer
		Dim vstrCompWord As String
		Dim strhelp As String
		Dim strTemp() As String
		
		If Not mbComp Then vbComp = CompareMethod.Binary Else vbComp = CompareMethod.Text
		' Middle index taken from the distance between bounds: 0 and 20 give 10.
		lMiddle = vllBound + (vlUBound - vllBound) \ 2
		vstrCompWord = rarrsWords(lMiddle)
		' The lower-bound value fills the pivot's slot, leaving the lower bound free for the final
		' exchange after the scans.
		rarrsWords(lMiddle) = rarrsWords(vllBound)
		lIndexLeft = vllBound + 1
		lIndexRight = vlUBound
		Do 
			' The left scan stops at the first element not less than the pivot; the right scan
			' stops at the first element not greater than it.
			For lIndexLeft = lIndexLeft To lIndexRight - 1
				vbCompResult0 = StrComp(vstrCompWord, rarrsWords(lIndexLeft), vbComp)
				If vbCompResult0 = -1 Or vbCompResult0 = 0 Then
					Exit For
				End If
			Next 
			
			For lIndexRight = lIndexRight To lIndexLeft Step -1
				vbCompResult0 = StrComp(rarrsWords(lIndexRight), vstrCompWord, vbComp)
				If vbCompResult0 = -1 Or vbCompResult0 = 0 Then
					Exit For
				End If
			Next 
			
			If lIndexLeft >= lIndexRight Then Exit Do
			
			strhelp = rarrsWords(lIndexLeft)
			rarrsWords(lIndexLeft) = rarrsWords(lIndexRight)
			rarrsWords(lIndexRight) = strhelp
			lIndexRight = lIndexRight - 1
			lIndexLeft = lIndexLeft + 1
		Loop 
		' The element where the right scan stopped moves to the lower bound, and the pivot takes
		' its place.
		rarrsWords(vllBound) = rarrsWords(lIndexRight)
		rarrsWords(lIndexRight) = vstrCompWord
		
		mlPartition = lIndexRight
		
		Exit Function
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mlPartition", MsgBoxStyle.Critical)
	End Function
	
	''' <summary>
	''' Sorts the range in place. Ranges spanning at most 12 positions (13 elements) go to
	''' mbobbleSort. Larger ones are partitioned, with the smaller side sorted by recursion and the
	''' larger side by looping, which keeps recursion depth low.
	''' </summary>
	Private Sub mQuickSort(ByRef rarrsWords() As String, ByVal vllBound As Integer, ByVal vlUBound As Integer)
		On Error GoTo ErrHandler
		
		Dim lPartition As Integer
		Do While vllBound < vlUBound
			If (vlUBound - vllBound) <= 12 Then
				mbobbleSort(rarrsWords, vllBound, vlUBound)
				Exit Sub
			Else
				lPartition = mlPartition(rarrsWords, vllBound, vlUBound)
				If (lPartition - vllBound) <= (vlUBound - lPartition) Then
					Call mQuickSort(rarrsWords, vllBound, lPartition - 1)
					vllBound = lPartition + 1
				Else
					Call mQuickSort(rarrsWords, lPartition + 1, vlUBound)
					vlUBound = lPartition - 1
				End If
			End If
		Loop 
		
		Exit Sub
ErrHandler: 
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::mQuickSort", MsgBoxStyle.Critical)
	End Sub
	
	''' <summary>
	''' Casts the content handler to the lexical handler of the same writer object so the comments
	''' go into its output.
	''' </summary>
	Private Sub maddComment(ByRef robjXMLContent As MSXML2.IVBSAXContentHandler)
		On Error GoTo ErrHandler
		
		Dim objXMLComment As MSXML2.IVBSAXLexicalHandler
		
		objXMLComment = CType(robjXMLContent, MSXML2.IVBSAXLexicalHandler)
		
		objXMLComment.comment("Northwind Automation, Control Systems")
		objXMLComment.comment("Product Engineering - Engineering Tools")
		objXMLComment.comment("PST Knowledge Builder Search Data File ")
		objXMLComment.comment(Today())
		objXMLComment.comment("Version 0.1 ")
		objXMLComment.comment("Information " & "'" & "kbsupport@northwind.example" & "'")
		
		objXMLComment = Nothing
		Exit Sub
ErrHandler: 
		objXMLComment = Nothing
		MsgBox("Error(" & Err.Number & "): " & Err.Description & vbCr & "Function:clsTextToXML::maddComment", MsgBoxStyle.Critical)
	End Sub
	
	''' <summary>
	''' Emits one element with optional text, then clears the shared attribute set so its attributes
	''' do not carry into the next element.
	''' </summary>
	Private Sub mGenerateXMLTag(ByRef robjXMLContent As MSXML2.IVBSAXContentHandler, ByRef robjAtrs As MSXML2.SAXAttributes40, ByVal vstrTagName As String, ByVal vstrTagContent As String)
		Try 
			robjXMLContent.startElement("", "", vstrTagName, robjAtrs)
			If vstrTagContent <> "" Then robjXMLContent.characters(vstrTagContent)
			
			robjXMLContent.endElement("", "", vstrTagName)
			robjAtrs.clear()
			
		Catch excep As Exception
			MsgBox("Function:clsTextToXML::mGenerateXMLTag" & excep.Message, MsgBoxStyle.Critical)
		End Try
	End Sub
	
	''' <summary>
	''' Returns the word with "?" removed and XML special characters replaced by entities; after an
	''' exception it shows the message and returns Nothing.
	''' </summary>
	Private Function mstrCheckSpecialCharecters(ByVal vstrCurWord As String) As String
		Try 
			
			If InStr(vstrCurWord, "?") <> 0 Then
				vstrCurWord = Replace(vstrCurWord, "?", "")
			End If
			' "&" is replaced first so the ampersands of later entities are not escaped again: "<"
			' becomes "&lt;", not "&amp;lt;". "?" is dropped, not escaped.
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
			
			
			mstrCheckSpecialCharecters = vstrCurWord
		Catch excep As Exception
			MsgBox("Error Description :" & excep.Message, MsgBoxStyle.Critical)
		End Try
		
	End Function
End Class
