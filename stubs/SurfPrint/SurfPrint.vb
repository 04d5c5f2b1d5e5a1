' Stands in for SurfPrint.exe, the print program that 007 CKBPrint.callPrint starts from
' Client\Bin. It prints nothing: it appends one line a request to SurfPrint.log beside itself,
' "<switches>|<file>|<file>...", the switches in their order ("/S", "/F", "/1/2/3/4/F", ...) and
' the files it would print: the one file of /S or of the header switches, or each line of the
' /F list file.
Module SurfPrint

    Sub Main()
        Dim strArgs As String
        Dim strSwitches As String = ""
        Dim strFiles As String = ""
        Dim strLine As String
        Dim objMatch As Match
        Dim intPos As Integer
        Dim strLog As String
        Dim objLock As FileStream = Nothing

        strArgs = Join(Environment.GetCommandLineArgs().Skip(1).ToArray(), " ")
        ' A switch is "/S", "/F" or "/1" to "/4" at the start or after a space.
        For Each objMatch In Regex.Matches(strArgs, "(?<=^|\s)/[SF1-4]")
            strSwitches = strSwitches & objMatch.Value
        Next
        intPos = InStrRev(strArgs, "/F")
        If InStr(strSwitches, "/F") > 0 Then
            For Each strLine In File.ReadAllLines(Trim(Mid(strArgs, intPos + 2)))
                If Trim(strLine) <> "" Then strFiles = strFiles & "|" & Trim(strLine)
            Next
        ElseIf InStr(strSwitches, "/S") > 0 Then
            strFiles = "|" & Trim(Left(strArgs, InStr(strArgs, " /S") - 1))
        Else
            strFiles = "|" & Trim(Mid(strArgs, InStrRev(strArgs, "/4") + 2))
        End If
        ' Started as "...\Bin\SurfPrint.exe", its own path may hold backslashes, which are no separator here.
        strLog = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location.Replace("\"c, "/"c)), "SurfPrint.log")
        ' Requests come at once (Print Entire Book starts three) and an append is a seek to the end
        ' and a write: the lock file lets one request append at a time.
        Do While objLock Is Nothing
            Try
                objLock = New FileStream(strLog & ".lock", FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
            Catch ex As IOException
                Threading.Thread.Sleep(20)
            End Try
        Loop
        File.AppendAllText(strLog, strSwitches & strFiles & Environment.NewLine)
        objLock.Close()
    End Sub

End Module
