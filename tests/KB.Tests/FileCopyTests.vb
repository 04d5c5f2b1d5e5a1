Imports Microsoft.Win32
Imports KB_FileCopy

' 008 clsFileCopy.mbCopyFiles: a page and every file it links, copied with its layout.
Public Class FileCopyTests

    ' page.htm links a stylesheet, an image, a missing image and sub/p2.htm; p2 links ../img/b.gif
    ' and p3.htm, which links c.gif. Returns the source folder.
    Private Shared Function WriteSite() As String
        Dim strSource As String = NewTempFolder()
        Directory.CreateDirectory(Path.Combine(strSource, "css"))
        Directory.CreateDirectory(Path.Combine(strSource, "img"))
        Directory.CreateDirectory(Path.Combine(strSource, "sub"))
        File.WriteAllText(Path.Combine(strSource, "page.htm"), "<html><head><link rel=""stylesheet"" href=""css/s.css""></head>" & vbLf & "<body><img src=""img/a.gif""><img src=""img/none.gif""><a href=""sub/p2.htm"">next</a></body></html>")
        File.WriteAllText(Path.Combine(strSource, "css", "s.css"), "body {}")
        File.WriteAllText(Path.Combine(strSource, "img", "a.gif"), "GIF89a")
        File.WriteAllText(Path.Combine(strSource, "img", "b.gif"), "GIF89a")
        File.WriteAllText(Path.Combine(strSource, "sub", "p2.htm"), "<img src=""../img/b.gif""><a href=""p3.htm"">on</a>")
        File.WriteAllText(Path.Combine(strSource, "sub", "p3.htm"), "<img src=""c.gif"">")
        File.WriteAllText(Path.Combine(strSource, "sub", "c.gif"), "GIF89a")
        Return strSource
    End Function

    Private Shared Function Copied(ByVal vstrDest As String) As String()
        ' Relative paths with "/" separators, sorted by ordinal. "F" (70) sorts before "c" (99),
        ' so FileCopy_Log.txt comes first.
        Return Directory.GetFiles(vstrDest, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(vstrDest.Length + 1).Replace("\", "/")).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub Mode0_CopiesLinkedFilesToTheDepthAndLogsMissingOnes()
        Dim strSource As String = WriteSite()
        Dim strDest As String = Path.Combine(NewTempFolder(), "out")
        Using objAnswer As New DialogAnswerer
            ' False here goes with the missing image being logged; no dialog is shown.
            Assert.False(New clsFileCopy().mbCopyFiles(0, 2, Path.Combine(strSource, "page.htm"), strDest))
            Assert.Empty(objAnswer.Messages)
        End Using
        ' With 2: page.htm links p2.htm, and p2 links b.gif and p3.htm, which are copied. c.gif,
        ' linked only from p3, is not.
        Assert.Equal({"FileCopy_Log.txt", "css/s.css", "img/a.gif", "img/b.gif", "page.htm", "sub/p2.htm", "sub/p3.htm"}, Copied(strDest))
        ' The log names the missing file by its full source path.
        Assert.Contains(Path.Combine(strSource, "img", "none.gif"), File.ReadAllText(Path.Combine(strDest, "FileCopy_Log.txt")))
    End Sub

    <Fact>
    Public Sub Mode0_XmlBringsItsStylesheetSchemaAndWhatTheOutputLinks()
        Dim strSource As String = NewTempFolder()
        ' The XML names its stylesheet by a processing instruction and its schema by
        ' xsi:noNamespaceSchemaLocation.
        File.WriteAllText(Path.Combine(strSource, "doc.xml"), "<?xml version=""1.0""?>" & vbLf & "<?xml-stylesheet type=""text/xsl"" href=""doc.xsl""?>" & vbLf & "<doc xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:noNamespaceSchemaLocation=""doc.xsd""><pic>a</pic></doc>")
        File.WriteAllText(Path.Combine(strSource, "doc.xsd"), "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""/>")
        ' The attribute value template turns the pic element's text "a" into the src "a.gif".
        File.WriteAllText(Path.Combine(strSource, "doc.xsl"), "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:template match=""/""><img src=""{doc/pic}.gif""/></xsl:template></xsl:stylesheet>")
        File.WriteAllText(Path.Combine(strSource, "a.gif"), "GIF89a")
        Dim strDest As String = NewTempFolder()
        Using objAnswer As New DialogAnswerer
            Assert.True(New clsFileCopy().mbCopyFiles(0, 1, Path.Combine(strSource, "doc.xml"), strDest))
        End Using
        ' a.gif is named only in the transform's output, so the copy has to run the stylesheet and
        ' scan what it produces.
        Assert.Equal({"FileCopy_Log.txt", "a.gif", "doc.xml", "doc.xsd", "doc.xsl"}, Copied(strDest))
    End Sub

    ' A schema named with no double quote after it: the copy ends, and the page's scan finds the
    ' schema. It runs on a thread of its own, so that a hang fails the test.
    <Fact>
    Public Sub Mode0_XmlWithNoDoubleQuoteAfterItsSchemaEnds()
        Dim strSource As String = NewTempFolder()
        ' The schema is named in single quotes.
        File.WriteAllText(Path.Combine(strSource, "doc.xml"), "<?xml version=""1.0""?>" & vbLf & "<doc schemaLocation='doc.xsd'/>")
        File.WriteAllText(Path.Combine(strSource, "doc.xsd"), "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""/>")
        Dim strDest As String = NewTempFolder()
        Dim bResult As Boolean
        ' A background thread does not keep the test process alive if the copy never ends. bResult
        ' is read only after a successful Join.
        Dim objThread As New Threading.Thread(Sub() bResult = New clsFileCopy().mbCopyFiles(0, 1, Path.Combine(strSource, "doc.xml"), strDest)) With {.IsBackground = True}
        objThread.Start()
        ' The copy has 30 seconds to finish.
        Assert.True(objThread.Join(30000))
        Assert.True(bResult)
        Assert.Equal({"FileCopy_Log.txt", "doc.xml", "doc.xsd"}, Copied(strDest))
    End Sub

    ' A link two folders up from a page copied to the destination's root would land outside it:
    ' it is logged and refused.
    <Fact>
    Public Sub Mode0_LinkAboveTheDestinationIsRefused()
        Dim strBase As String = NewTempFolder()
        ' The page sits at s\a\b, so ../../top.gif resolves to s\top.gif, which exists.
        Dim strPage As String = Path.Combine(strBase, "s", "a", "b", "page.htm")
        Directory.CreateDirectory(Path.GetDirectoryName(strPage))
        File.WriteAllText(strPage, "<img src=""../../top.gif"">")
        File.WriteAllText(Path.Combine(strBase, "s", "top.gif"), "GIF89a")
        ' The page is copied to out\page.htm, where the same link would resolve to
        ' strBase\top.gif, outside the destination.
        Dim strDest As String = Path.Combine(strBase, "d", "out")
        Using objAnswer As New DialogAnswerer
            Assert.False(New clsFileCopy().mbCopyFiles(0, 1, strPage, strDest))
            Assert.Empty(objAnswer.Messages)
        End Using
        Assert.False(File.Exists(Path.Combine(strBase, "top.gif")))
        Assert.Equal({"FileCopy_Log.txt", "page.htm"}, Copied(strDest))
    End Sub

    <Fact>
    Public Sub Mode0_MissingSourceIsRefused()
        Using objAnswer As New DialogAnswerer
            ' The destination exists; only the source is missing.
            Assert.False(New clsFileCopy().mbCopyFiles(0, 1, Path.Combine(NewTempFolder(), "none.htm"), NewTempFolder()))
            ' Last, because other messages may come before this one.
            Assert.Equal("The source file does not exist.", objAnswer.Messages.Last())
        End Using
    End Sub

    ' A source that is not HTML or XML is refused and left as it was.
    <Fact>
    Public Sub Mode0_NonHtmlSourceIsRefusedAndLeftAsItWas()
        Dim strSource As String = Path.Combine(NewTempFolder(), "a.gif")
        File.WriteAllText(strSource, "GIF89a")
        Using objAnswer As New DialogAnswerer
            ' The source is a gif, which is neither HTML nor XML.
            Assert.False(New clsFileCopy().mbCopyFiles(0, 1, strSource, NewTempFolder()))
            Assert.Equal({"The source file must be an HTML or XML file."}, objAnswer.Messages)
        End Using
        ' The content is unchanged; mode 3 is the one that rewrites its source as UTF-16.
        Assert.Equal("GIF89a", File.ReadAllText(strSource))
    End Sub

    ' Mode 3 asks for the source in frmUserInput, and for the destination in frmBrowseFolder,
    ' where a new folder is made in frmCreateFolder; then it converts the chosen source to UTF-16
    ' and shows the progress form.
    <Fact>
    Public Sub Mode3_AsksThroughTheFormsAndShowsProgress()
        Dim strSource As String = WriteSite()
        Dim strBase As String = NewTempFolder()
        ' The folder "out" made through frmCreateFolder ends up under the Path value written here,
        ' so strBase\out is the expected destination.
        Using objKey As RegistryKey = Registry.LocalMachine.CreateSubKey(KB_KEY & "\Compiler\KBFileCopy")
            objKey.SetValue("Path", strBase)
        End Using
        ' Each button is clicked once, after the dialog it waits for has closed; a dialog still
        ' open after 20 s is closed, so that a failing step fails the test instead of hanging it.
        Dim colClicked As New HashSet(Of String)
        ' Timed from the start, so the 20-second limit covers the whole run.
        Dim objWatch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        ' Finds an open form by its Name.
        Dim objIsOpen = Function(ByVal vstrName As String) Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = vstrName)
        Dim objClick = Sub(ByVal vobjForm As Form, ByVal vstrButton As String)
                           Dim objButton As Button = CType(vobjForm.Controls.Find(vstrButton, True)(0), Button)
                           ' HashSet.Add returns False when the name is already present, so each
                           ' button is clicked at most once. BeginInvoke posts the click to the
                           ' form, so the handler returns before any dialog the click opens.
                           If colClicked.Add(vobjForm.Name & "." & vstrButton) Then vobjForm.BeginInvoke(New MethodInvoker(Sub() objButton.PerformClick()))
                       End Sub
        ' Checks the time first and then acts by form name.
        Dim objHandler = Function(ByVal vobjForm As Form) As Boolean
                             ' After 20 seconds, any form passed in is closed.
                             If objWatch.Elapsed.TotalSeconds > 20 Then vobjForm.Close()
                             Select Case vobjForm.Name
                                 Case "frmUserInput"
                                     ' First visit: fill in the source page and open the folder
                                     ' browser.
                                     If Not colClicked.Contains("frmUserInput.cmdSelectFolder") Then
                                         vobjForm.Controls.Find("txtSourceFile", True)(0).Text = Path.Combine(strSource, "page.htm")
                                         objClick(vobjForm, "cmdSelectFolder")
                                     ElseIf colClicked.Contains("frmBrowseFolder.cmdOk") And Not objIsOpen("frmBrowseFolder") Then
                                         objClick(vobjForm, "cmdOk")
                                     End If
                                 Case "frmBrowseFolder"
                                     ' The browser first asks for a new folder, and confirms only
                                     ' after frmCreateFolder's OK was clicked and that form has
                                     ' closed.
                                     If Not colClicked.Contains("frmBrowseFolder.cmdNewFolder") Then
                                         objClick(vobjForm, "cmdNewFolder")
                                     ElseIf colClicked.Contains("frmCreateFolder.cmdOk") And Not objIsOpen("frmCreateFolder") Then
                                         objClick(vobjForm, "cmdOk")
                                     End If
                                 Case "frmCreateFolder"
                                     ' The new folder is named out.
                                     vobjForm.Controls.Find("txtDirName", True)(0).Text = "out"
                                     objClick(vobjForm, "cmdOk")
                             End Select
                             Return True
                         End Function
        Using objAnswer As New DialogAnswerer(DialogResult.OK, objHandler)
            ' Mode 3 takes the source and destination from the forms, so both arguments are
            ' Nothing.
            Assert.False(New clsFileCopy().mbCopyFiles(3, 1, Nothing, Nothing))
        End Using
        Dim strDest As String = Path.Combine(strBase, "out")
        ' With 1: page.htm and its own links are copied. none.gif is missing, and p2's links
        ' (b.gif and p3.htm) are not followed.
        Assert.Equal({"FileCopy_Log.txt", "css/s.css", "img/a.gif", "page.htm", "sub/p2.htm"}, Copied(strDest))
        ' FF FE is the UTF-16 little-endian byte-order mark.
        Assert.Equal(New Byte() {&HFF, &HFE}, File.ReadAllBytes(Path.Combine(strSource, "page.htm")).Take(2))
        Using objKey As RegistryKey = Registry.LocalMachine.OpenSubKey(KB_KEY & "\Compiler\KBFileCopy")
            ' The stored path ends in a separator; the Replace makes the comparison independent of
            ' which separator is used.
            Assert.Equal(strDest & "/", CStr(objKey.GetValue("Path")).Replace("\", "/"))
        End Using
        ' Exactly one progress form remains open after the call returns; the test closes it.
        Dim objProgress As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmFileCopy")
        Assert.True(objProgress.Visible)
        objProgress.Close()
    End Sub
End Class
