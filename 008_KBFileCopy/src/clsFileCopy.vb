' Copies an HTML or XML page together with the files it links to, following links into further
' pages down to a chosen depth. mbCopyFiles checks the input and the destination, opens a log file
' there, rewrites the start file's text encoding in place, copies the file and then passes it to
' mParseText. mParseText reads a file into one string, and mparseForValidFiles scans that string
' for names with known extensions. Each new file found is copied and, if it is a page, parsed
' again along the same path. Module fields hold the run's shared state (file system object, log
' stream, error count, root paths, handled files), so mbcheckForvalidInput must run before any
' other member.
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class clsFileCopy

    ''' <summary>
    ''' Deepest level whose pages are parsed; the start file is level 1 and 0 means no limit.
    ''' </summary>
    Private mlGenLevel As Integer
    ''' <summary>
    ''' Log file opened by mbCheckDesPath in the destination root and closed by mbCopyFiles, so
    ''' every error writer must run between those two points.
    ''' </summary>
    Private mobjErrorStream As Scripting.TextStream
    ''' <summary>
    ''' Count of logged problems; mbCopyFiles returns True only when it is still 0 at the end.
    ''' </summary>
    Private mlErrors As Integer
    ''' <summary>
    ''' Upper-cased full path of the start file, compared with the current file's path so that only
    ''' the top-level file drives the progress bar.
    ''' </summary>
    Private mstrSource As String
    ''' <summary>
    ''' Normalised destination root with a trailing backslash; mbCheckBackUp measures link depth
    ''' against it.
    ''' </summary>
    Private mstrDesPath As String
    ''' <summary>
    ''' Created in mbcheckForvalidInput and used by every later step.
    ''' </summary>
    Private mobjFso As Scripting.FileSystemObject
    ''' <summary>
    ''' Paths already handled, kept from index 1 upward; index 0 is left unused.
    ''' </summary>
    Private marrsFilesParsed() As String
    ''' <summary>
    ''' Entry point. Modes 0 to 3 are accepted: 2 and 3 take their values from the input dialog, and
    ''' 1 and 3 show the progress form. Returns True only when the whole run logged no error; an
    ''' exception shows a message and returns False.
    ''' </summary>
    Public Function mbCopyFiles(ByVal vintMode As Short, Optional ByVal vintLevel As Short = 0, Optional ByVal vstrSourceFile As String = Nothing, Optional ByVal vstrDesPath As String = Nothing) As Boolean
        Dim arrstrTempHolder() As String
        Dim lngBiggestPath As Integer
        Dim intCount As Integer
        Dim strParseString As String
        Dim strDirHolder As String
        Dim fso As Scripting.FileSystemObject
        Dim fil As Scripting.File
        Dim fld As Scripting.Folder

        Try
            ' The dialog's values replace whatever arguments were passed in.
            If vintMode = 2 Or vintMode = 3 Then
                frmUserInput.DefInstance.txtLevel.Text = vintLevel
                frmUserInput.DefInstance.ShowDialog()
                vstrSourceFile = frmUserInput.DefInstance.txtSourceFile.Text
                vstrDesPath = frmUserInput.DefInstance.txtDesFolder.Text
                ' The level text is converted to Short, so non-numeric text raises an exception
                ' and lands in the Catch below.
                vintLevel = frmUserInput.DefInstance.txtLevel.Text
                frmUserInput.DefInstance.Close()
            End If
            ' Validation also normalises vstrDesPath by reference, creates the destination folders
            ' and opens the log, and the steps below depend on all three.
            If Not mbcheckForvalidInput(vintMode, vintLevel, vstrSourceFile, vstrDesPath) Then Return False
            ' Runs on the source that is copied, once it has been validated.
            Call mConvertFileToUTF16(vstrSourceFile, "")
            ' The last element of this split is the bare file name, which is shown as the first
            ' copied file.
            arrstrTempHolder = Split(vstrSourceFile, "\")
            'set module scoped variables
            mstrSource = UCase(vstrSourceFile)
            mstrDesPath = vstrDesPath
            mlErrors = 0
            ' Seeds the handled-files list with the start file so that later lookups have
            ' something to compare against.
            ReDim marrsFilesParsed(1)
            marrsFilesParsed(1) = vstrSourceFile
            If vintMode = 1 Or vintMode = 3 Then frmFileCopy.DefInstance.Show()
            ' at this point we have ensured that the path is valid so lets
            'copy the first file over.
            Call mCopyFileFromSourceToDes(vstrSourceFile, vstrDesPath)
            frmFileCopy.DefInstance.txtFilesCopied.Text = arrstrTempHolder(UBound(arrstrTempHolder)) & vbCrLf
            frmFileCopy.DefInstance.Cursor = Cursors.WaitCursor
            ' The requested depth is stored in the field before the local is reused as the start
            ' file's level of 1.
            mlGenLevel = vintLevel
            vintLevel = 1
            Call mParseText(vstrSourceFile, vstrDesPath, vintLevel)
            frmFileCopy.DefInstance.Cursor = Cursors.Default
            ' The log is closed only on the normal path; every copy and parse step must be
            ' finished before this line.
            mobjErrorStream.Close()
            frmFileCopy.DefInstance.lblStatusinfo.Text = LoadResString(101)
            ' Only success sets a status text; on errors the label keeps its existing text, which
            ' is still made visible below.
            If mlErrors = 0 Then
                frmFileCopy.DefInstance.lblErrorInfo.Text = LoadResString(102)
                mbCopyFiles = True
            Else
                mbCopyFiles = False
            End If
            frmFileCopy.DefInstance.lblErrorInfo.Visible = True
            frmFileCopy.DefInstance.cmdClose.Enabled = True
        Catch ex As Exception
            ' An exception skips the assignment of a return value, so the function returns False.
            MsgBox(LoadResString(103) & Err.Description & vbCr & LoadResString(104) & Err.Number)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the mode and level are in range, the source checks pass for modes 0
    ''' and 1, and mbCheckDesPath succeeds; every Exit Function returns False. rstrDesPath comes
    ''' back normalised.
    ''' </summary>
    Private Function mbcheckForvalidInput(ByVal vintMode As Short, ByVal vintLevel As Short, ByVal vstrSourceFile As String, ByRef rstrDesPath As String) As Boolean
        Try
            ' The file system object is created here, so every later method depends on this
            ' validation having run first.
            mobjFso = New Scripting.FileSystemObject
            'do some input valiadtion
            ' check for the correct mode
            If vintMode < 0 Or vintMode > 3 Then
                MsgBox(LoadResString(106), MsgBoxStyle.Critical)
                Exit Function
            End If

            'check for the correct level
            If Not IsNumeric(vintLevel) Or vintLevel < 0 Then
                MsgBox(LoadResString(105), MsgBoxStyle.Critical)
                Exit Function
            End If
            ' check for a valid source
            If vintMode = 0 Or vintMode = 1 Then
                If vstrSourceFile = Nothing Or rstrDesPath = Nothing Then
                    MsgBox(LoadResString(107), MsgBoxStyle.Critical)
                    Exit Function
                End If
                If Not mobjFso.FileExists(vstrSourceFile) Then
                    MsgBox(LoadResString(108), MsgBoxStyle.Critical)
                    Exit Function
                End If
                ' Upper-casing only affects the local copy used for the extension test below; the
                ' caller's path keeps its case.
                vstrSourceFile = UCase(vstrSourceFile)
                ' The path must end in one of the extensions.
                If Right(vstrSourceFile, 4) <> ".HTM" And Right(vstrSourceFile, 5) <> ".HTML" And Right(vstrSourceFile, 4) <> ".XML" Then
                    MsgBox(LoadResString(109), MsgBoxStyle.Critical)
                    Exit Function
                End If
            End If
            If mbCheckDesPath(rstrDesPath) Then
                mbcheckForvalidInput = True
                ' The destination path is appended to the label's existing text.
                frmFileCopy.DefInstance.lblDesPath.Text = frmFileCopy.DefInstance.lblDesPath.Text & rstrDesPath
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104) & Err.Number)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the destination as "drive\folder\...\" from its parts, creates the folders and
    ''' opens the log. Example: "C:/out//site" splits to C:, out, empty, site and comes back as
    ''' "C:\out\site\". Returns False if the drive is missing or anything throws.
    ''' </summary>
    Private Function mbCheckDesPath(ByRef rstrDesPath As String) As Boolean
        Dim intCounter As Integer
        Dim arrHolder() As String
        Try
            rstrDesPath = Replace(rstrDesPath, "/", "\")
            arrHolder = Split(rstrDesPath, "\")
            ' Restarts the path from the drive part; the loop below adds the middle parts and
            ' drops empty ones from doubled separators.
            rstrDesPath = arrHolder(0) & "\"
            If Not mobjFso.DriveExists(arrHolder(0)) Then
                MsgBox(LoadResString(111), MsgBoxStyle.Critical)
                Exit Function
            End If

            ' The last part is left out here because it may be a file name, which is decided
            ' below.
            For intCounter = 1 To UBound(arrHolder) - 1
                If arrHolder(intCounter) <> vbNullString Then
                    rstrDesPath = rstrDesPath & arrHolder(intCounter) & "\"
                End If
            Next intCounter
            ' A last part with a dot is dropped as a file name when its extension is known, e.g.
            ' "C:\out\page.htm" gives "C:\out\". Otherwise it is kept as a folder, e.g.
            ' "C:\out\v1.2" gives "C:\out\v1.2\".
            If InStr(1, arrHolder(UBound(arrHolder)), ".") <> 0 Then
                If Not CheckForValidFileName(arrHolder(UBound(arrHolder))) Then
                    rstrDesPath = rstrDesPath & arrHolder(UBound(arrHolder)) & "\"
                End If
            ElseIf UBound(arrHolder) > 0 And arrHolder(UBound(arrHolder)) <> vbNullString Then
                rstrDesPath = rstrDesPath & arrHolder(UBound(arrHolder)) & "\"
            End If
            If mbcreateFolders(rstrDesPath) Then
                MsgBox(LoadResString(112), MsgBoxStyle.Critical)
                Exit Function
            End If
            'create a new log file
            mobjErrorStream = mobjFso.CreateTextFile(rstrDesPath & "FileCopy_Log.txt", True, True)
            Return True
        Catch
            MsgBox(LoadResString(113), MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the text after the last dot occurs in the extension list. The test is a
    ''' substring search of the whole list string, so any fragment of a listed extension also
    ''' counts.
    ''' </summary>
    Private Function CheckForValidFileName(ByVal strFileName As String) As Boolean
        Try
            Dim arrTempvar() As String
            Dim strFileextensions As String
            CheckForValidFileName = True
            strFileextensions = "HTM|HTML|PDF|XML|XSL|XSD|DTD|DOC|TXT|GIF|JPG|JPEG|BMP|WMF|CSS|JS|VBS|PNG|SVG|SVGZ"
            arrTempvar = Split(strFileName, ".")
            If InStr(strFileextensions, UCase(arrTempvar(UBound(arrTempvar))), vbBinaryCompare) = 0 Then
                CheckForValidFileName = False
            End If
        Catch ex As Exception
            CheckForValidFileName = True
        End Try
    End Function

    ''' <summary>
    ''' Reads one file, splits its path into folder and file name, handles an XML file's schema and
    ''' stylesheet, then scans the text for linked files. vstrDesFile may be a folder or a file
    ''' path; a file name is stripped off so that links resolve against the folder.
    ''' </summary>
    Private Sub mParseText(ByVal vstrSourceFile As String, ByVal vstrDesFile As String, ByVal vintLevel As Short)
        Dim arrstrTempHolder() As String
        Dim intCount As Integer
        Dim strSourceFile As String
        Dim strDirHolder As String
        Dim objStreamObject As Scripting.TextStream
        Dim strParseString As String
        Try
            If mobjFso.FileExists(vstrSourceFile) Then
                objStreamObject = mobjFso.OpenTextFile(vstrSourceFile, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateUseDefault)
                ' seperate the path and the filename from the Source
                vstrSourceFile = Replace(vstrSourceFile, "/", "\")
                arrstrTempHolder = Split(vstrSourceFile, "\")
                vstrSourceFile = vbNullString
                ' Rebuilds the folder part with a trailing backslash, since link names are later
                ' appended to it directly.
                For intCount = 0 To UBound(arrstrTempHolder) - 1
                    vstrSourceFile = vstrSourceFile & arrstrTempHolder(intCount) & "\"
                Next
                ' After the loop intCount equals UBound, so this is the file name.
                strSourceFile = arrstrTempHolder(intCount)

                'seperate the filename from the path in case a file name was specified
                If InStr(vstrDesFile, ".") <> 0 Then
                    vstrDesFile = Replace(vstrDesFile, "/", "\")
                    arrstrTempHolder = Split(vstrDesFile, "\")
                    vstrDesFile = vbNullString
                    For intCount = 0 To UBound(arrstrTempHolder) - 1
                        vstrDesFile = vstrDesFile & arrstrTempHolder(intCount) & "\"
                    Next
                End If
                ' Lines are joined with spaces, so a line break ends a name scan just as a space
                ' does; DoEvents keeps the form responsive during long reads.
                Do While Not objStreamObject.AtEndOfStream
                    System.Windows.Forms.Application.DoEvents()
                    strParseString = strParseString & " " & objStreamObject.ReadLine
                Loop
                objStreamObject.Close()
                objStreamObject = Nothing
                'if this is an xml file then look for the style sheet and parse that out
                If InStr(UCase(strSourceFile), ".XML") <> 0 Then
                    Call mparseXML(strParseString, vstrSourceFile, vstrDesFile, strSourceFile, vintLevel)
                End If
                ' Only the top-level file sets the progress maximum, so nested files do not reset
                ' the bar.
                If mstrSource = UCase(vstrSourceFile & strSourceFile) Then
                    frmFileCopy.DefInstance.pbFileCopyStatus.Max = Len(strParseString)
                End If
                Call mparseForValidFiles(strParseString, vstrSourceFile, vstrDesFile, strSourceFile, vintLevel)
            End If
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        Finally
            objStreamObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks each dot in the text, asks mgetExtensionFileName for a name around it, and resolves
    ''' that name against the current source and destination folders. An existing file that is new
    ''' and stays inside the destination root is listed, copied and, when it is a page, parsed one
    ''' level deeper. A name whose source file is missing is logged and counted.
    ''' </summary>
    Private Sub mparseForValidFiles(ByVal vstrParseString As String, ByVal vstrSourcePath As String, ByVal vstrDesPath As String, ByVal vstrCurFile As String, ByVal vintLevel As Short)
        Dim intpos As Integer
        Dim strExtensionholder As String
        Try
            strExtensionholder = vbNullString
            intpos = 1
            Do While True
                intpos = InStr(intpos, vstrParseString, ".")
                If intpos <> 0 Then
                    Call mgetExtensionFileName(intpos, vstrParseString, strExtensionholder)
                    ' A result without a dot is an extension-only match with no name in front of
                    ' it and is ignored.
                    If strExtensionholder <> vbNullString And InStr(strExtensionholder, ".") <> 0 Then
                        Dim strSource, strDes As String
                        ' GetAbsolutePathName collapses "..", so a relative link such as
                        ' "../img/a.gif" becomes a full path on each side.
                        strSource = mobjFso.GetAbsolutePathName(vstrSourcePath & strExtensionholder)
                        strDes = mobjFso.GetAbsolutePathName(vstrDesPath & strExtensionholder)
                        If mobjFso.FileExists(strSource) Then
                            ' VB's And evaluates both sides, so mbCheckForNewFiles records the
                            ' path and mbCheckBackUp may log, even when the other test fails.
                            If mbCheckForNewFiles(strDes) And mbCheckBackUp(strExtensionholder, vstrDesPath, vstrSourcePath & vstrCurFile) Then
                                'create the path if it does not exist and copy the file
                                frmFileCopy.DefInstance.txtFilesCopied.Text = frmFileCopy.DefInstance.txtFilesCopied.Text & strExtensionholder & vbCrLf
                                Call mbcreateFolders(strDes)
                                Call mCopyFileFromSourceToDes(strSource, strDes)
                                strExtensionholder = UCase(strExtensionholder)
                                ' ".HTM" also matches ".HTML"; these are the only types that are
                                ' followed further.
                                If InStr(strExtensionholder, ".HTM") <> 0 Or InStr(strExtensionholder, ".HTML") <> 0 Or InStr(strExtensionholder, ".XML") <> 0 Then
                                    ' Example with a depth of 2: pages linked from the start file
                                    ' are parsed at level 2, but pages linked from those would be
                                    ' at level 3 and are only copied.
                                    If vintLevel + 1 <= mlGenLevel Or mlGenLevel = 0 Then
                                        Call mParseText(strSource, strDes, vintLevel + 1)
                                    End If
                                End If
                            End If
                        Else
                            'the file did not exist
                            mobjErrorStream.WriteLine("#####################################")
                            mobjErrorStream.WriteLine(LoadResString(115) & strSource)
                            mobjErrorStream.WriteLine(LoadResString(114))
                            mobjErrorStream.WriteLine("#####################################")
                            mobjErrorStream.WriteBlankLines(2)
                            mlErrors = mlErrors + 1
                        End If
                    End If
                Else
                    ' No more dots remain, so the bar is filled to the text length before leaving
                    ' the loop.
                    If mstrSource = UCase(vstrSourcePath & vstrCurFile) Then
                        frmFileCopy.DefInstance.pbFileCopyStatus.Value = Len(vstrParseString)
                    End If
                    Exit Do
                End If
                If mstrSource = UCase(vstrSourcePath & vstrCurFile) Then
                    frmFileCopy.DefInstance.pbFileCopyStatus.Value = intpos
                End If
                ' Clearing the holder is needed because mgetExtensionFileName appends to it.
                strExtensionholder = Nothing
                ' Moving one place past the dot lets the next search find the following dot.
                intpos = intpos + 1
            Loop
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        End Try
    End Sub

    ''' <summary>
    ''' Reads the characters after the dot at vlPos. When they form a known extension of 2 to 4
    ''' letters, the name part found by mgetFileName is put in front of it. A digit or second dot
    ''' inside the extension cancels the match, while a space ends it. rstrHolder is appended to,
    ''' so the caller must clear it before each call. A non-empty result without a dot means no file
    ''' name was found, and the caller relies on that dot to tell the cases apart.
    ''' </summary>
    Private Sub mgetExtensionFileName(ByVal vlPos As Integer, ByVal vstrParseString As String, ByRef rstrHolder As String)
        Dim intCount As Integer
        Dim strannumericpool As String
        Dim strNumeric As String
        Dim strParsedHolder As String
        Dim strExtensionPool As String
        Dim arrExtensionpool() As String
        Try
            strExtensionPool = "HTM|HTML|PDF|XML|XSL|XSD|DTD|DOC|TXT|GIF|JPG|JPEG|BMP|WMF|CSS|JS|VBS|PNG|SVG|SVGZ"
            arrExtensionpool = Split(strExtensionPool, "|")
            strannumericpool = "[AaBbCcDdEeFfGgHhIiJjKkLlMmNnOoPpQqRrSsTtUuVvWwXxYyZz0123456789]"
            strNumeric = "[0123456789]"
            For intCount = vlPos + 1 To Len(vstrParseString)
                strParsedHolder = Mid(vstrParseString, intCount, 1)
                ' Letters, digits, "_", "-" and "." continue the scan; any other character, such
                ' as a quote or a space, ends it.
                If strParsedHolder Like strannumericpool Or InStr(strParsedHolder, "_") <> 0 Or InStr(strParsedHolder, "-") <> 0 Or InStr(strParsedHolder, "_") <> 0 Or strParsedHolder = "." Then
                    ' A digit or a second dot makes the text after the dot invalid, e.g. "v1.5"
                    ' gives an empty result.
                    If strParsedHolder Like strNumeric Or strParsedHolder = "." Or strParsedHolder = "@" Then
                        rstrHolder = vbNullString
                        Exit For
                    End If
                    rstrHolder = rstrHolder & strParsedHolder
                Else
                    Exit For
                End If
            Next

            'check if the HOlder has a proper extension and if so append the extension to extension name
            If rstrHolder <> vbNullString And Len(rstrHolder) >= 2 And Len(rstrHolder) <= 4 Then
                For intCount = 0 To UBound(arrExtensionpool)
                    ' Example: for src="img/logo.gif" the run "gif" matches, the holder becomes
                    ' ".gif", and mgetFileName adds the name in front of it.
                    If Trim(arrExtensionpool(intCount)) = UCase(Trim(rstrHolder)) Then
                        rstrHolder = "." & rstrHolder
                        Call mgetFileName(vlPos, vstrParseString, rstrHolder)
                        Exit For
                    End If
                Next
                ' The loop ran to the end without a match, so the run is not a known extension.
                If intCount > UBound(arrExtensionpool) Then
                    rstrHolder = vbNullString
                End If
            End If
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        End Try
    End Sub

    ''' <summary>
    ''' Walks backwards from the character before the dot and prepends the name found to rstrHolder.
    ''' An "@" empties the result, so that mail-style text is not taken as a file. An empty name
    ''' empties rstrHolder.
    ''' </summary>
    Private Sub mgetFileName(ByVal vlPos As Integer, ByVal vstrParseString As String, ByRef rstrHolder As String)
        Dim intCount As Integer
        Dim strFileNameholder As String
        Dim strannumericpool As String
        Dim strParsedHolder As String
        Try
            strannumericpool = "[AaBbCcDdEeFfGgHhIiJjKkLlMmNnOoPpQqRrSsTtUuVvWwXxYyZz0123456789]"
            For intCount = vlPos - 1 To 1 Step -1
                strParsedHolder = Mid(vstrParseString, intCount, 1)
                ' Spaces are accepted, so a name keeps growing leftwards until a character outside
                ' this set appears or the text starts.
                If strParsedHolder Like strannumericpool Or strParsedHolder = " " Or InStr(strParsedHolder, "_") <> 0 Or InStr(strParsedHolder, "-") <> 0 Or InStr(strParsedHolder, ".") <> 0 Or InStr(strParsedHolder, "@") <> 0 Or InStr(strParsedHolder, "/") <> 0 Or InStr(strParsedHolder, "\") <> 0 Then
                    If strParsedHolder = "@" Then
                        strFileNameholder = vbNullString
                        Exit For
                    End If
                    strFileNameholder = strParsedHolder & strFileNameholder
                    ' After a path separator the scan takes every character up to the nearest
                    ' quote, "=" or ">", so folder names may contain any characters; for
                    ' "img/logo.gif" in a quoted attribute this yields "img/logo".
                    If strParsedHolder = "/" Or strParsedHolder = "\" Then
                        intCount = intCount - 1
                        strParsedHolder = Mid(vstrParseString, intCount, 1)
                        Do While strParsedHolder <> """" And strParsedHolder <> "=" And strParsedHolder <> ">"
                            strFileNameholder = strParsedHolder & strFileNameholder
                            intCount = intCount - 1
                            strParsedHolder = Mid(vstrParseString, intCount, 1)
                        Loop
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If strFileNameholder = vbNullString Then
                rstrHolder = vbNullString
            Else
                rstrHolder = strFileNameholder & rstrHolder
            End If
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the schema named by the first ".XSD" in the text, then always hands the text on to
    ''' mtransformXML. rstrXML is by reference because the transformation may replace it.
    ''' </summary>
    Private Sub mparseXML(ByRef rstrXML As String, ByVal vstrSourceFile As String, ByVal vstrDesPath As String, ByRef rstrCurFile As String, ByVal vintLevel As Short)
        Dim intposXSD As Integer
        Dim intPos As Integer
        Dim intStartPos As Integer
        Try
            intposXSD = InStr(UCase(rstrXML), ".XSD")
            If intposXSD <> 0 Then
                intPos = 1
                ' Steps through the quotes before ".XSD"; intStartPos ends just after the last of
                ' them. Example: in schemaLocation="s/a.xsd" it is the "s" of "s/a.xsd". With no
                ' quote before it, the name starts at the beginning of the text.
                Do While intPos < intposXSD
                    intStartPos = intPos
                    intPos = InStr(intPos, rstrXML, """")
                    If intPos = 0 Then Exit Do
                    intPos = intPos + 1
                Loop
                Dim strFile, strSource, strDes As String
                ' The length includes the four characters of ".XSD".
                strFile = Mid(rstrXML, intStartPos, (intposXSD + 4) - intStartPos)
                strSource = mobjFso.GetAbsolutePathName(vstrSourceFile & strFile)
                strDes = mobjFso.GetAbsolutePathName(vstrDesPath & strFile)
                ' Unlike the link scan, this records the source path in the handled list.
                If mbCheckForNewFiles(strSource) Then
                    If mbCheckBackUp(strFile, vstrDesPath, vstrSourceFile & rstrCurFile) Then
                        Call mbcreateFolders(strDes)
                        If mobjFso.FileExists(strSource) Then
                            Call mCopyFileFromSourceToDes(strSource, strDes)
                            frmFileCopy.DefInstance.txtFilesCopied.Text = frmFileCopy.DefInstance.txtFilesCopied.Text & strFile & vbCrLf
                        End If
                    End If
                End If
            End If
            Call mtransformXML(rstrXML, vstrSourceFile, vstrDesPath, rstrCurFile, vintLevel)
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        End Try
    End Sub

    ''' <summary>
    ''' When the text has an xml-stylesheet instruction, copies the stylesheet named in its href,
    ''' scans the raw XML for links, and then replaces rstrXML with the result of applying the
    ''' source-side stylesheet to the source XML. The caller's later scan therefore covers the
    ''' transformed output as well.
    ''' </summary>
    Private Sub mtransformXML(ByRef rstrXML As String, ByVal vstrSourceFile As String, ByVal vstrDesPath As String, ByRef rstrCurFile As String, ByVal vintLevel As Short)
        Dim intpos As Integer
        Dim intHoldingpos As Integer
        Dim objXMLDoc As MSXML2.DOMDocument40
        Dim objStylesheetDoc As MSXML2.DOMDocument40
        objXMLDoc = New MSXML2.DOMDocument40Class
        objStylesheetDoc = New MSXML2.DOMDocument40Class
        Try
            'transform this file if it has a stylesheet attached to it
            intpos = InStr(UCase(rstrXML), "<?XML-STYLESHEET")
            If intpos <> 0 Then
                ' Only a double-quoted href after the instruction is found; adding 6 skips the
                ' characters of HREF=".
                intpos = InStr(intpos, UCase(rstrXML), "HREF=""")
                intpos = intpos + 6
                intHoldingpos = InStr(intpos, rstrXML, """")
                Dim strFile, strDes, strSource As String
                ' Example: href="style/s.xsl" gives "style/s.xsl".
                strFile = Mid(rstrXML, intpos, intHoldingpos - intpos)
                strSource = mobjFso.GetAbsolutePathName(vstrSourceFile & strFile)
                strDes = mobjFso.GetAbsolutePathName(vstrDesPath & strFile)
                If mbCheckForNewFiles(strSource) Then
                    If mbCheckBackUp(strFile, vstrDesPath, vstrSourceFile & rstrCurFile) Then
                        Call mbcreateFolders(strDes)
                        If mobjFso.FileExists(strSource) Then
                            Call mCopyFileFromSourceToDes(strSource, strDes)
                            frmFileCopy.DefInstance.txtFilesCopied.Text = frmFileCopy.DefInstance.txtFilesCopied.Text & strFile & vbCrLf
                            If mstrSource = UCase(vstrSourceFile & rstrCurFile) Then
                                frmFileCopy.DefInstance.lblStatusinfo.Text = LoadResString(116)
                                frmFileCopy.DefInstance.pbFileCopyStatus.Max = Len(rstrXML)
                            End If
                            ' Links in the raw XML are scanned before the text is replaced by the
                            ' transformation output.
                            Call mparseForValidFiles(rstrXML, vstrSourceFile, vstrDesPath, rstrCurFile, vintLevel)
                            ' Both documents are loaded again from disk rather than from the
                            ' string that was read.
                            objXMLDoc.load(vstrSourceFile & rstrCurFile)
                            objStylesheetDoc.load(strSource)
                            rstrXML = objXMLDoc.transformNode(objStylesheetDoc)
                            If mstrSource = UCase(vstrSourceFile & rstrCurFile) Then
                                frmFileCopy.DefInstance.lblStatusinfo.Text = LoadResString(117)
                                frmFileCopy.DefInstance.Refresh()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
        End Try
    End Sub

    ''' <summary>
    ''' Creates each missing folder of the path one level at a time, since CreateFolder makes a
    ''' single level. The last part is treated as a file name and skipped: "C:\out\img\logo.gif"
    ''' creates C:\out and C:\out\img, while a path ending in "\" has all of its folders created.
    ''' </summary>
    Private Function mbcreateFolders(ByVal vstrFilePath As String) As Boolean
        Dim arrHolder() As String
        Dim intCounter As Integer
        Try
            vstrFilePath = Replace(vstrFilePath, "/", "\")
            arrHolder = Split(vstrFilePath, "\")
            vstrFilePath = arrHolder(0)
            'build the path and create the folder if it does not exist
            For intCounter = 1 To UBound(arrHolder) - 1
                vstrFilePath = vstrFilePath & "\" & arrHolder(intCounter)
                If Not mobjFso.FolderExists(vstrFilePath) Then
                    mobjFso.CreateFolder(vstrFilePath)
                End If
            Next intCounter
        Catch ex As Exception
            MsgBox(LoadResString(103) & ex.Message & vbCr & LoadResString(104))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rejects a link whose folder part climbs above the destination root. Every ".." folder
    ''' segment counts as one level up. Example: with the root "C:\out\", a page copied to
    ''' vstrDesPath "C:\out\site\" may climb one level; "../a.gif" passes, while "../../a.gif" is
    ''' logged and refused. An exception refuses the link without logging.
    ''' </summary>
    Private Function mbCheckBackUp(ByVal vstrHolder As String, ByVal vstrDesPath As String, ByVal vstrCurFile As String) As Boolean
        Dim arrtempdir() As String
        Dim arrHolder() As String
        Dim intDirlevel As Integer
        Dim intCount As Integer
        Try
            vstrHolder = Replace(vstrHolder, "/", "\")
            arrHolder = Split(vstrHolder, "\")
            arrtempdir = Split(vstrDesPath, "\")
            For intCount = 0 To UBound(arrHolder) - 1
                ' count the folder parts that back up a level
                If arrHolder(intCount) = ".." Then
                    intDirlevel = intDirlevel + 1
                End If
            Next
            'if the back up was greater than the amount of Sub dirs below the root then abort the file
            If UBound(arrtempdir) - UBound(Split(mstrDesPath, "\")) < intDirlevel Then
                mobjErrorStream.WriteLine("#####################################")
                mobjErrorStream.WriteLine(LoadResString(118) & vstrCurFile)
                mobjErrorStream.WriteLine(LoadResString(119) & vstrHolder)
                mobjErrorStream.WriteLine(LoadResString(120) & vstrDesPath)
                mobjErrorStream.WriteLine(LoadResString(121))
                mobjErrorStream.WriteLine("#####################################")
                mobjErrorStream.WriteBlankLines(2)
                mlErrors = mlErrors + 1
                mbCheckBackUp = False
            Else
                mbCheckBackUp = True
            End If
        Catch
            mbCheckBackUp = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True and records the path when it is not yet in the list; a path already present
    ''' returns False. The comparison is a plain string comparison, so different spellings of one
    ''' path count as different.
    ''' </summary>
    Private Function mbCheckForNewFiles(ByVal vstrSourcePath As String) As Boolean
        Dim intCount As Integer
        Try
            For intCount = 1 To UBound(marrsFilesParsed)
                If marrsFilesParsed(intCount) = vstrSourcePath Then
                    Return False
                End If
            Next
            ' Reaching here means the loop finished without a match, so intCount is one past the
            ' end and becomes the new slot.
            If intCount > UBound(marrsFilesParsed) Then
                ReDim Preserve marrsFilesParsed(intCount)
                frmFileCopy.DefInstance.Refresh()
                marrsFilesParsed(intCount) = vstrSourcePath
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies with overwrite on. A failure does not stop the run: it is written to the log and
    ''' counted. The destination may be a folder ending in "\" or a full file path.
    ''' </summary>
    Private Sub mCopyFileFromSourceToDes(ByVal vstrSourceFile As String, ByVal vstrDesPath As String)
        On Error Resume Next
        mobjFso.CopyFile(vstrSourceFile, vstrDesPath, True)
        ' Under On Error Resume Next a nonzero Err.Number is the only sign that the copy failed.
        If Err.Number <> vbEmpty Then
            mobjErrorStream.WriteLine("#####################################")
            mobjErrorStream.WriteLine(LoadResString(118) & vstrSourceFile)
            mobjErrorStream.WriteLine(LoadResString(120) & vstrDesPath)
            mobjErrorStream.WriteLine(LoadResString(122) & Err.Description)
            mobjErrorStream.WriteLine("#####################################")
            mobjErrorStream.WriteBlankLines(2)
            mlErrors = mlErrors + 1
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a text file as UTF-16 unless it already starts with one of the two UTF-16
    ''' signatures named below. Despite its name, IsUnicode set to True means that a conversion will
    ''' take place. With no destination, or a destination equal to the source, the output goes to a
    ''' temporary file that then replaces the source.
    ''' </summary>
    Private Sub mConvertFileToUTF16(ByVal strSourceFile As String, Optional ByVal strDestFile As String = "")

        Dim SrcStream As IO.FileStream ' The original stream
        Dim ByteArray(4) As Byte ' Byte array to hold signatures
        Dim IsUnicode As Boolean ' Flag if we find signature
        Dim Convert As Boolean = False  ' Flag if we convert or not

        Try
            ' Check if Unicode  (Can't determine UTF-8 right here)
            IsUnicode = False
            strSourceFile.Trim()
            SrcStream = New IO.FileStream(strSourceFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)     '// UTF8    EF BB BF
            If SrcStream.CanSeek Then
                ' The first four bytes are read once to check the signatures; the stream is closed
                ' before any rewrite.
                SrcStream.Read(ByteArray, 0, 4)
                If ByteArray(0) = &HEF And ByteArray(1) = &HBB And ByteArray(2) = &HBF Then
                    IsUnicode = True
                ElseIf ByteArray(0) = &H0 And ByteArray(1) = &H0 And ByteArray(2) = &HFE And ByteArray(3) = &HFF Then
                    IsUnicode = True    ' UCS-4 
                ElseIf ByteArray(0) = &HFF And ByteArray(1) = &HFE Then
                    IsUnicode = False   ' UTF-16  Little Endian
                ElseIf ByteArray(0) = &HFE And ByteArray(1) = &HFF Then
                    IsUnicode = False   ' UTF-16  Big Endian
                Else
                    IsUnicode = True    ' It's not anything at all - use StreamReader default (assume UTF-8 without signature) 
                End If
            End If
            SrcStream.Close()
            SrcStream = Nothing
            ' If is Unicode set the encoding to Unicode for the destination
            If IsUnicode Then
                strDestFile.Trim()
                If strSourceFile = strDestFile Or strDestFile.Length = 0 Then
                    strDestFile = strSourceFile & "_KBTemp_"
                    Convert = True
                End If

                ' StreamReader detects the input encoding from the file's signature and falls back
                ' to UTF-8, and each line is written out again through the UTF-16 writer.
                Dim readInStream As New IO.StreamReader(strSourceFile)
                Dim writeOutStream As New IO.StreamWriter(strDestFile, False, System.Text.Encoding.Unicode)
                Dim dataLine As String = readInStream.ReadLine
                While Not dataLine Is Nothing
                    writeOutStream.WriteLine(dataLine)
                    dataLine = readInStream.ReadLine
                End While
                readInStream.Close()
                writeOutStream.Close()
                'Overwrites current file if new file was written to temp
                If Convert Then
                    ' Normal attributes are set first so that a read-only source can still be
                    ' deleted and replaced.
                    If IO.File.Exists(strSourceFile) Then IO.File.SetAttributes(strSourceFile, IO.FileAttributes.Normal)
                    IO.File.Delete(strSourceFile)
                    IO.File.Move(strDestFile, strSourceFile)
                End If
            End If
        Catch ex As IO.IOException
            MessageBox.Show("FileCopy:mConvertFileToUTF16: " & ex.Message)
        Catch err As Exception
            MessageBox.Show("FileCopy:mConvertFileToUTF16: " & err.Message)
        End Try
    End Sub

End Class
