' Stands in for DriveListBox of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6): only the members the parts call.
' A "drive" on this machine: there are no drive letters; the one drive is the file-system root
' "/", the root of every rooted path ("/srv/kb" or "\srv\kb"). The list holds just it, and a
' letter such as "C:" names no drive here (as in the Scripting stand-in).
Imports System.IO

Public Class DriveListBox
    Inherits ComboBox

    Public Sub New()
        MyBase.New()
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Items.Add(mDriveOf(Directory.GetCurrentDirectory()))
        Me.SelectedIndex = 0
    End Sub

    ' The selected drive. Set takes a drive or a full path and selects its drive, raising error
    ' 68 (Device unavailable) for one not in the list; SelectedIndexChanged fires when it changes.
    Public Property Drive() As String
        Get
            Return CStr(Me.SelectedItem)
        End Get
        Set(ByVal Value As String)
            Dim intIndex As Integer = Me.Items.IndexOf(mDriveOf(Value))
            If intIndex < 0 Then Err.Raise(68, , "Device unavailable")
            Me.SelectedIndex = intIndex
        End Set
    End Property

    ' The root of a path, with "\" read as the separator; "" for a relative path or none.
    Private Function mDriveOf(ByVal vstrPath As String) As String
        If vstrPath Is Nothing Then Return ""
        vstrPath = vstrPath.Replace("\"c, Path.DirectorySeparatorChar)
        If Not Path.IsPathRooted(vstrPath) Then Return ""
        Return Path.GetPathRoot(vstrPath)
    End Function

End Class
