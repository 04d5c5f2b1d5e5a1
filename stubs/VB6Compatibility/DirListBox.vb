' Stands in for DirListBox of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6): only the members the parts call. It lists the
' folders above Path, Path itself and its subfolders; a double-click opens the folder clicked.
Imports System.Collections.Generic
Imports System.IO

Public Class DirListBox
    Inherits ListBox

    ' Raised whenever Path changes, also when code sets it.
    Public Event Change(ByVal eventSender As Object, ByVal eventArgs As EventArgs)

    Private mstrPath As String

    ' One line of the list: the folder's full path, shown as its name indented by depth.
    Private Class DirItem
        Public Path As String
        Public Text As String
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Sub New()
        MyBase.New()
        mstrPath = Directory.GetCurrentDirectory()
        mFill()
    End Sub

    ' The folder shown. Set raises error 76 (Path not found) for a folder that does not exist.
    Public Property Path() As String
        Get
            Return mstrPath
        End Get
        Set(ByVal Value As String)
            Dim strPath As String
            If Value Is Nothing Then Value = ""
            strPath = Value.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If strPath = "" OrElse Not Directory.Exists(strPath) Then Err.Raise(76, , "Path not found")
            strPath = IO.Path.GetFullPath(strPath)
            If strPath.Length > IO.Path.GetPathRoot(strPath).Length Then strPath = strPath.TrimEnd(IO.Path.DirectorySeparatorChar)
            If strPath = mstrPath Then Exit Property
            mstrPath = strPath
            mFill()
            RaiseEvent Change(Me, EventArgs.Empty)
        End Set
    End Property

    ' Reloads the list from the disk.
    Public Overrides Sub Refresh()
        mFill()
        MyBase.Refresh()
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        If Me.SelectedItem IsNot Nothing Then Me.Path = CType(Me.SelectedItem, DirItem).Path
    End Sub

    Private Sub mFill()
        Dim colChain As New List(Of String)
        Dim objDir As DirectoryInfo = New DirectoryInfo(mstrPath)
        Dim intDepth As Integer
        Dim strSub As String

        Do While objDir IsNot Nothing
            colChain.Insert(0, objDir.FullName)
            objDir = objDir.Parent
        Loop
        Me.BeginUpdate()
        Me.Items.Clear()
        For intDepth = 0 To colChain.Count - 1
            mAdd(colChain(intDepth), intDepth)
        Next
        Me.SelectedIndex = colChain.Count - 1
        Try
            Dim arrSubs() As String = Directory.GetDirectories(mstrPath)
            Array.Sort(arrSubs, StringComparer.OrdinalIgnoreCase)
            For Each strSub In arrSubs
                mAdd(strSub, colChain.Count)
            Next
        Catch ex As UnauthorizedAccessException
            ' A folder that may not be listed shows without subfolders.
        End Try
        Me.EndUpdate()
    End Sub

    Private Sub mAdd(ByVal vstrPath As String, ByVal vintDepth As Integer)
        Dim objItem As New DirItem
        Dim strName As String = IO.Path.GetFileName(vstrPath.TrimEnd(IO.Path.DirectorySeparatorChar))
        objItem.Path = vstrPath
        If strName = "" Then strName = vstrPath
        objItem.Text = New String(" "c, 2 * vintDepth) & strName
        Me.Items.Add(objItem)
    End Sub

End Class
