' Stands in for the Microsoft Scripting Runtime (scrrun.dll, type library Scripting): the
' FileSystemObject, TextStream, File and Folder members the parts call, done with System.IO.
'
' Drives on this machine: there are no drive letters. The one drive is the root of the file
' system, "/". A drive is named by the part of a path before its first separator, so a rooted
' path such as "/srv/kb" (or "\srv\kb") gives "" and DriveExists("") is True; "/" and "\" name
' it too. A letter such as "C:" names no drive here, so DriveExists("C:") is False.
'
' Paths may come with backslashes; each is turned into the platform's separator before use.
' ANSI text is code page 1252. An open file may be opened again (shared for reading and writing).

Public Enum IOMode
    ForReading = 1
    ForWriting = 2
    ForAppending = 8
End Enum

Public Enum Tristate
    TristateTrue = -1
    TristateFalse = 0
    TristateUseDefault = -2
End Enum

Public Class FileSystemObject

    ' The path with the platform's separator in place of each backslash.
    Friend Shared Function mstrNativePath(ByVal vstrPath As String) As String
        Return vstrPath.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    Friend Shared ReadOnly Property mobjAnsi() As Encoding
        Get
            Return Encoding.GetEncoding(1252)
        End Get
    End Property

    ' Opens a text file. Reading: TristateTrue reads UTF-16LE, TristateUseDefault follows a
    ' byte order mark and reads ANSI without one, TristateFalse reads ANSI. Writing and
    ' appending: TristateTrue writes UTF-16LE (with its byte order mark at the start of the
    ' file), otherwise ANSI. A missing file is created only when create is True.
    Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As IOMode = IOMode.ForReading, Optional ByVal Create As Boolean = False, Optional ByVal Format As Tristate = Tristate.TristateFalse) As TextStream
        Dim strPath As String = mstrNativePath(FileName)
        Dim objEncoding As Encoding = If(Format = Tristate.TristateTrue, Encoding.Unicode, mobjAnsi)
        If Not IO.File.Exists(strPath) Then
            If Not Create Then Throw New FileNotFoundException("File not found", FileName)
            IO.File.WriteAllBytes(strPath, New Byte() {})
        End If
        Select Case IOMode
            Case IOMode.ForReading
                Return New TextStream(New StreamReader(New FileStream(strPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), objEncoding, Format = Tristate.TristateUseDefault))
            Case IOMode.ForAppending
                Return New TextStream(New StreamWriter(New FileStream(strPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite), objEncoding))
            Case Else
                Return New TextStream(New StreamWriter(New FileStream(strPath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite), objEncoding))
        End Select
    End Function

    ' Creates a text file for writing, UTF-16LE when Unicode is True, else ANSI. An existing
    ' file is replaced only when Overwrite is True.
    Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True, Optional ByVal Unicode As Boolean = False) As TextStream
        Dim objMode As FileMode = If(Overwrite, FileMode.Create, FileMode.CreateNew)
        Return New TextStream(New StreamWriter(New FileStream(mstrNativePath(FileName), objMode, FileAccess.Write, FileShare.ReadWrite), If(Unicode, Encoding.Unicode, mobjAnsi)))
    End Function

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return IO.File.Exists(mstrNativePath(FileSpec))
    End Function

    Public Function FolderExists(ByVal FolderSpec As String) As Boolean
        Return Directory.Exists(mstrNativePath(FolderSpec))
    End Function

    ' True for the root of the file system only; see the top of this file.
    Public Function DriveExists(ByVal DriveSpec As String) As Boolean
        Return DriveSpec = "" Or DriveSpec = "/" Or DriveSpec = "\"
    End Function

    ' Creates one folder; raises when it exists already or its parent folder is missing.
    Public Function CreateFolder(ByVal Path As String) As Folder
        Dim strPath As String = IO.Path.GetFullPath(mstrNativePath(Path))
        If Directory.Exists(strPath) Or IO.File.Exists(strPath) Then Throw New IOException("File already exists: " & Path)
        If Not Directory.Exists(IO.Path.GetDirectoryName(strPath.TrimEnd(IO.Path.DirectorySeparatorChar))) Then Throw New DirectoryNotFoundException("Path not found: " & Path)
        Directory.CreateDirectory(strPath)
        Return New Folder(strPath)
    End Function

    ' Copies one file; a Destination ending in a separator is a folder that gets the same name.
    Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
        Dim strSource As String = mstrNativePath(Source)
        Dim strDest As String = mstrNativePath(Destination)
        If strDest.EndsWith(IO.Path.DirectorySeparatorChar) Then strDest = strDest & IO.Path.GetFileName(strSource)
        IO.File.Copy(strSource, strDest, OverWriteFiles)
    End Sub

    ' Raises when the file is missing; Force deletes a read-only file too.
    Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
        Dim strPath As String = mstrNativePath(FileSpec)
        If Not IO.File.Exists(strPath) Then Throw New FileNotFoundException("File not found", FileSpec)
        If Force Then IO.File.SetAttributes(strPath, FileAttributes.Normal)
        IO.File.Delete(strPath)
    End Sub

    Public Function GetAbsolutePathName(ByVal Path As String) As String
        Return IO.Path.GetFullPath(mstrNativePath(Path))
    End Function

    ' The last part of the path; a trailing separator is passed over.
    Public Function GetFileName(ByVal Path As String) As String
        Return IO.Path.GetFileName(mstrNativePath(Path).TrimEnd(IO.Path.DirectorySeparatorChar))
    End Function

    ' Raises when the file is missing.
    Public Function GetFile(ByVal FilePath As String) As File
        Dim strPath As String = mstrNativePath(FilePath)
        If Not IO.File.Exists(strPath) Then Throw New FileNotFoundException("File not found", FilePath)
        Return New File(IO.Path.GetFullPath(strPath))
    End Function

    ' Raises when the folder is missing.
    Public Function GetFolder(ByVal FolderPath As String) As Folder
        Dim strPath As String = mstrNativePath(FolderPath)
        If Not Directory.Exists(strPath) Then Throw New DirectoryNotFoundException("Path not found: " & FolderPath)
        Return New Folder(IO.Path.GetFullPath(strPath))
    End Function
End Class

Public Class FileSystemObjectClass
    Inherits FileSystemObject
End Class

Public Class File
    Private ReadOnly mstrPath As String

    Friend Sub New(ByVal vstrPath As String)
        mstrPath = vstrPath
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return mstrPath
        End Get
    End Property

    Public ReadOnly Property ParentFolder() As Folder
        Get
            Return New Folder(IO.Path.GetDirectoryName(mstrPath))
        End Get
    End Property

    ' The type name Windows gives the extension: "Text Document" for .txt, else e.g. "HTM File".
    Public ReadOnly Property Type() As String
        Get
            Dim strExt As String = IO.Path.GetExtension(mstrPath).TrimStart("."c).ToUpperInvariant()
            If strExt = "TXT" Then Return "Text Document"
            Return Trim(strExt & " File")
        End Get
    End Property
End Class

Public Class Folder
    Private ReadOnly mstrPath As String

    Friend Sub New(ByVal vstrPath As String)
        mstrPath = vstrPath
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return mstrPath
        End Get
    End Property

    ' The files directly in the folder.
    Public ReadOnly Property Files() As IEnumerable
        Get
            Dim colFiles As New List(Of File)
            For Each strFile As String In Directory.GetFiles(mstrPath)
                colFiles.Add(New File(strFile))
            Next
            Return colFiles
        End Get
    End Property
End Class

' A text file opened for reading or for writing. WriteLine ends lines with CR LF.
Public Class TextStream
    Private ReadOnly mobjReader As StreamReader
    Private ReadOnly mobjWriter As StreamWriter

    Friend Sub New(ByVal vobjReader As StreamReader)
        mobjReader = vobjReader
    End Sub

    ' Each write reaches the file at once, so a stream that the caller never closes loses nothing.
    Friend Sub New(ByVal vobjWriter As StreamWriter)
        mobjWriter = vobjWriter
        mobjWriter.AutoFlush = True
    End Sub

    Public ReadOnly Property AtEndOfStream() As Boolean
        Get
            Return mobjReader.Peek() = -1
        End Get
    End Property

    Public Function ReadLine() As String
        Return mobjReader.ReadLine()
    End Function

    Public Function ReadAll() As String
        Return mobjReader.ReadToEnd()
    End Function

    Public Sub Write(ByVal Text As String)
        mobjWriter.Write(Text)
    End Sub

    Public Sub WriteLine(Optional ByVal Text As String = "")
        mobjWriter.Write(Text & vbCrLf)
    End Sub

    Public Sub WriteBlankLines(ByVal Lines As Integer)
        Dim i As Integer
        For i = 1 To Lines
            mobjWriter.Write(vbCrLf)
        Next
    End Sub

    Public Sub Close()
        If mobjReader IsNot Nothing Then mobjReader.Close()
        If mobjWriter IsNot Nothing Then mobjWriter.Close()
    End Sub
End Class
